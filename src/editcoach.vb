' Backs the Add/Edit Coaches page. On load it fills the page header and two dropdowns: coaches
' sorted by name, and clothing style numbers. The page then calls the public load functions with a
' JSON object whose values sit under keys such as i1 and s1. loadEditCoach or loadNewCoach sets
' the current coach in iCID and records its photo in sPhotoChosen. loadChangePhoto and loadClothes
' only change the previews, and loadSaveCoach writes the form values back into CoachList(iCID), so
' one of the two must run before a save.
Option Explicit On
Option Strict Off
Imports ElectricUI

Public Class editcoach
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' ID of the coach the page is working on; set by loadEditCoach or loadNewCoach and used as the
    ''' CoachList index by loadSaveCoach.
    ''' </summary>
    Dim iCID As Integer
    ''' <summary>
    ''' Photo file name to store on save; seeded from the coach on edit or new, and overwritten when
    ''' a file is picked in loadChangePhoto.
    ''' </summary>
    Dim sPhotoChosen As String

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Remember the previous page name before this page claims the active one.
        sLastForm = sActiveForm
        sActiveForm = "Edit Coach"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sCenterText As String
        Dim sRightText As String

        sCenterText = League.GetLeagueName
        ' The league logo is shown beside the name only when its file exists on disk; otherwise
        ' the header is plain text.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sCenterText)
        Else
            webui.setCenterWindowRegion(sCenterText)
        End If
        sRightText = GetToday()
        webui.setRightWindowRegion(sRightText)

        ' Both dropdowns are filled once here; loadNewCoach refills the coach list after adding a
        ' coach.
        webui.html("#ddselectcoach", getCoaches(), False)
        webui.html("#ddselectstyle", getStyles(), False)

        ShowLeagueBanner(0, "Add/Edit Coaches")
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Background image for this page, supplied through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the coach dropdown as item divs whose data-value is the CoachID and whose text is
    ''' "Last, First", plus the team abbreviation in brackets when TeamID is above 0. Labels and IDs
    ''' go into parallel arrays from slot 1, are sorted together, then emitted in order.
    ''' </summary>
    Private Function getCoaches()

        Dim sb As New System.Text.StringBuilder
        Dim tmpCoach As clsCoach
        Dim i, j As Integer
        Dim tmpString As String
        Dim tmpCID As Integer
        Dim tmpName() As String
        Dim tmpID() As Integer

        ' Arrays are sized to Count so slots 1 to Count are usable; slot 0 stays empty.
        ReDim tmpName(CoachList.Count)
        ReDim tmpID(CoachList.Count)

        j = 0
        For i = 1 To CoachList.Count()
            tmpCoach = CoachList(i)

            j = j + 1
            tmpString = tmpCoach.GetLastName & ", " & tmpCoach.GetFirstName
            If tmpCoach.TeamID > 0 Then tmpString = tmpString & " (" & TeamList(tmpCoach.TeamID).GetTeamAbbrev & ")"
            tmpName(j) = tmpString
            tmpID(j) = tmpCoach.CoachID

            tmpCoach = Nothing

        Next

        ' Bubble sort on the label text with the ID swapped in step, so each data-value stays with
        ' its name. With Option Compare at its default the comparison is binary, so "Zane, A"
        ' sorts before "adams, B" because capitals come first.
        For i = 1 To j
            For k = 1 To j - 1
                If tmpName(k) > tmpName(k + 1) Then
                    tmpString = tmpName(k)
                    tmpName(k) = tmpName(k + 1)
                    tmpName(k + 1) = tmpString
                    tmpCID = tmpID(k)
                    tmpID(k) = tmpID(k + 1)
                    tmpID(k + 1) = tmpCID
                End If
            Next
        Next

        For i = 1 To j
            sb.Append("<div class='item' data-value='" & tmpID(i) & "'>" & tmpName(i) & "</div>")
        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' One item per clothing style, numbered 1 to ClothesEnd; the number is both value and label
    ''' and matches the N.png files that loadClothes and loadEditCoach show.
    ''' </summary>
    Private Function getStyles()

        Dim sb As New System.Text.StringBuilder
        Dim i As Integer

        For i = 1 To ClothesEnd
            sb.Append("<div class='item' data-value='" & i & "'>" & i & "</div>")

        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Shows the clothing image for the style number sent in i1; it changes only the preview, and
    ''' the number is saved later from the form by loadSaveCoach.
    ''' </summary>
    Public Function loadClothes(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim tmpFile As String
        Dim iStyle As Integer

        iStyle = CInt(getValueFromJSDataObject(jsonObj, "i1", Nothing))
        tmpFile = iStyle & ".png"
        webui.html("#imgeditclothes", "<img src='disk://graphics/coaches/clothes/" & tmpFile & "' style='max-width:185px; max-height:135px;'>", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user pick a face image from the coaches fac folder and previews it. The dialog runs
    ''' through runOnUIThread because Windows Forms dialogs need the UI thread. Only the bare file
    ''' name (SafeFileName) is kept in sPhotoChosen, without a folder; Cancel leaves the photo and
    ''' preview as they were.
    ''' </summary>
    Public Function loadChangePhoto(ByVal webui As WebUI, ByVal jsonObj As Object)

        webui.runOnUIThread(Sub()
                                Dim s As String = ""
                                Dim myTestDialog As New System.Windows.Forms.OpenFileDialog
                                myTestDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\coaches\fac\"
                                myTestDialog.Title = "Available Photos"
                                myTestDialog.Filter = "DDS:CB 2024 Photo Files|*.png; *.jpg; *.gif"
                                If myTestDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                                    s = myTestDialog.SafeFileName
                                    sPhotoChosen = s

                                    webui.html("#imgeditpic", "<img src='disk://graphics/coaches/fac/" & s & "' style='max-width:185px; max-height:135px;'>", False)

                                End If

                            End Sub)

        Return Nothing
    End Function

    ''' <summary>
    ''' Loads one coach into the form. It sets iCID from i1, seeds sPhotoChosen with the stored
    ''' photo, updates both preview images and returns a dictionary of field values for the page.
    ''' Skill keys without a suffix read slot 1 and those ending in p read slot 2.
    ''' </summary>
    Public Function loadEditCoach(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim o As New System.Collections.Generic.Dictionary(Of String, Object)()
        Dim picURL As String
        Dim styleURL As String
        Dim tmpCoach As clsCoach

        iCID = CInt(getValueFromJSDataObject(jsonObj, "i1", Nothing))

        tmpCoach = CoachList(iCID)
        sPhotoChosen = tmpCoach.GetCoachPhoto

        ' A missing photo file falls back to default.png with no clothing. When the stored photo
        ' lies under fac/, clothing is shown on top of it, and a style of 0 or less is shown and
        ' returned as style 1 (CoachStyle 0 gives 1.png and cstyle 1). Other photos report cstyle
        ' 0 and an empty clothing image.
        If fileExists(League.GetCoachPhotoPath & tmpCoach.GetCoachPhoto) Then
            picURL = "disk://graphics/coaches/" & tmpCoach.GetCoachPhoto
            If tmpCoach.GetCoachPhoto.Substring(0, 4) = "fac/" Then
                If tmpCoach.CoachStyle > 0 Then
                    styleURL = "disk://graphics/coaches/clothes/" & tmpCoach.CoachStyle & ".png"
                    o.Add("cstyle", tmpCoach.CoachStyle)
                Else
                    styleURL = "disk://graphics/coaches/clothes/1.png"
                    o.Add("cstyle", 1)
                End If
            Else
                styleURL = ""
                o.Add("cstyle", 0)
            End If
        Else
            picURL = "disk://graphics/coaches/default.png"
            styleURL = ""
            o.Add("cstyle", 0)
        End If

        o.Add("first", tmpCoach.GetFirstName())
        o.Add("last", tmpCoach.GetLastName())
        o.Add("age", tmpCoach.CoachAge)
        o.Add("ambition", tmpCoach.Ambition)
        o.Add("academics", tmpCoach.Academics)
        o.Add("discipline", tmpCoach.Discipline)
        o.Add("integrity", tmpCoach.Integrity)
        o.Add("temper", tmpCoach.Temper)

        o.Add("phil1", tmpCoach.PlayerPref)
        o.Add("phil2", tmpCoach.Rotation)
        o.Add("phil3", tmpCoach.OffPace)
        o.Add("phil4", tmpCoach.CrashOffReb)
        o.Add("phil5", tmpCoach.DefIntensity)
        o.Add("phil6", tmpCoach.CrashDefReb)
        o.Add("phil7", tmpCoach.FullCtD)
        o.Add("phil8", tmpCoach.ZoneD)

        o.Add("offskill", tmpCoach.GetOffSkill(1))
        o.Add("defskill", tmpCoach.GetDefSkill(1))
        o.Add("recruiting", tmpCoach.GetRecruiting(1))
        o.Add("scouting", tmpCoach.GetScouting(1))
        o.Add("devplayers", tmpCoach.GetDevPlayer(1))

        o.Add("offskillp", tmpCoach.GetOffSkill(2))
        o.Add("defskillp", tmpCoach.GetDefSkill(2))
        o.Add("recruitingp", tmpCoach.GetRecruiting(2))
        o.Add("scoutingp", tmpCoach.GetScouting(2))
        o.Add("devplayersp", tmpCoach.GetDevPlayer(2))

        webui.html("#imgeditpic", "<img src='" & picURL & "' style='max-width:185px; max-height:135px;'>", False)
        ' An empty styleURL still writes an img tag, so any earlier clothing preview is replaced.
        webui.html("#imgeditclothes", "<img src='" & styleURL & "' style='max-width:185px; max-height:135px;'>", False)

        tmpCoach = Nothing
        Return o
    End Function

    ''' <summary>
    ''' Creates a random computer coach, appends it to CoachList, refreshes the coach dropdown and
    ''' returns its new ID under cid. It also makes the new coach current through iCID and
    ''' sPhotoChosen, so a following loadSaveCoach writes onto it.
    ''' </summary>
    Public Function loadNewCoach(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim o As New System.Collections.Generic.Dictionary(Of String, Object)()
        Dim newCoach As New clsCoach
        Dim rating As Integer
        Dim level As Integer
        Dim test As Integer
        Dim work(5) As Integer


        ' The ID equals the position the coach takes after Add, which keeps CoachList(iCID)
        ' lookups pointing at it.
        iCID = CoachList.Count + 1

        ' Level 1 draws from the highest base-rating range and later levels from lower ones;
        ' rating drives reputation and the extra skill points given out below.
        level = RandomRange(1, 4)
        If level = 1 Then
            rating = RandomRange(250, 350)
        ElseIf level = 2 Then
            rating = RandomRange(200, 265)
        ElseIf level = 3 Then
            rating = RandomRange(150, 215)
        Else
            rating = RandomRange(130, 190)
        End If

        newCoach = New clsCoach

        With newCoach
            .Academics = RandomRange(1, 5)
            .AllAmericanPlayers = 0
            .AlmaMater = 0
            .AllConfPlayers = 0
            .Ambition = RandomRange(1, 5)
            .CareerEarnings = 0
            .Championships = 0
            .CoachAge = RandomRange(35, 65)
            .CoachExperience = 0
            .CoachID = iCID
            .CoachLosses = 0
            .CoachWins = 0
            .ConfChamps = 0
            .ConfCOY = 0
            .ContractPerYear = 0
            .ContractYears = 0
            ' Rating scaled to a 20-point scale, e.g. rating 300 gives Int(300 / 500 * 20) = 12.
            .CurrentRep = Int(rating / 500 * 20)
            .CrashDefReb = RandomRange(2, 9)
            .CrashOffReb = RandomRange(2, 9)
            .DefIntensity = RandomRange(1, 10)
            .Destiny = RandomRange(1, 200)
            .DevPoints = 0
            .Discipline = RandomRange(1, 5)
            .DraftedPlayers = 0
            .Final4s = 0
            test = RandomRange(1, 100)
            .FireRating = 10
            ' Historical reputation steps up with rating, e.g. rating 240 falls in the 201–275
            ' band and gets 29.
            If rating <= 150 Then
                .HistoricalRep = 4
            ElseIf rating <= 200 Then
                .HistoricalRep = 12
            ElseIf rating <= 275 Then
                .HistoricalRep = 29
            ElseIf rating <= 325 Then
                .HistoricalRep = 37
            ElseIf rating <= 375 Then
                .HistoricalRep = 50
            ElseIf rating <= 425 Then
                .HistoricalRep = 63
            Else
                .HistoricalRep = 70
            End If
            ' Weighted roll: integrity 3 for rolls 8–70, 4 for 71–90, 5 above 90, and 1 or 2 for
            ' the lowest seven rolls.
            test = RandomRange(1, 100)
            If test <= 2 Then
                .Integrity = 1
            ElseIf test <= 7 Then
                .Integrity = 2
            ElseIf test <= 70 Then
                .Integrity = 3
            ElseIf test <= 90 Then
                .Integrity = 4
            Else
                .Integrity = 5
            End If
            .IsHuman = False
            .Level = level
            ' Rolls of 80 or less give MainDef 1 with a low ZoneD drawn from 1–4; higher rolls
            ' give MainDef 2–5 with ZoneD drawn from 4–10.
            test = RandomRange(1, 100)
            If test <= 80 Then
                .MainDef = 1
                .ZoneD = RandomRange(1, 4)
            ElseIf test <= 90 Then
                .MainDef = 2
                .ZoneD = RandomRange(4, 10)
            ElseIf test <= 94 Then
                .MainDef = 3
                .ZoneD = RandomRange(4, 10)
            ElseIf test <= 97 Then
                .MainDef = 4
                .ZoneD = RandomRange(4, 10)
            ElseIf test <= 100 Then
                .MainDef = 5
                .ZoneD = RandomRange(4, 10)
            End If
            ' Same 80/10/4/3/3 split of the roll as MainDef, drawn independently.
            test = RandomRange(1, 100)
            If test <= 80 Then
                .MainPress = 1
            ElseIf test <= 90 Then
                .MainPress = 2
            ElseIf test <= 94 Then
                .MainPress = 3
            ElseIf test <= 97 Then
                .MainPress = 4
            ElseIf test <= 100 Then
                .MainPress = 5
            End If
            .MainTournAppear = 0
            .Mentor = 0
            .NationalCOY = 0
            .NationalPOYs = 0
            ' Most rolls give a mid-range value; the rest give lower or higher ones.
            test = RandomRange(1, 100)
            If test <= 80 Then
                .NormalOff = RandomRange(60, 75)
            ElseIf test <= 90 Then
                .NormalOff = RandomRange(30, 60)
            ElseIf test <= 95 Then
                .NormalOff = RandomRange(70, 100)
            ElseIf test <= 100 Then
                .NormalOff = RandomRange(20, 40)
            End If

            ' Rounds down to a multiple of 5, e.g. 67 gives Int(67 / 100 * 20) = 13, times 5 = 65;
            ' TransOff later takes the rest of 100.
            .NormalOff = Int((.NormalOff) / 100 * 20) * 5

            test = RandomRange(1, 100)
            If test <= 70 Then
                .OffFocus = 3
            ElseIf test <= 80 Then
                .OffFocus = 4
            ElseIf test <= 90 Then
                .OffFocus = 2
            ElseIf test <= 95 Then
                .OffFocus = 1
            Else
                .OffFocus = 5
            End If
            .OffPace = RandomRange(2, 9)
            .PlayerPref = RandomRange(2, 9)
            ' Higher FullCtD values are rarer: 10 needs a roll of 1, while 3 covers rolls 51–80.
            test = RandomRange(1, 100)
            If test <= 1 Then
                .FullCtD = 10
            ElseIf test <= 3 Then
                .FullCtD = 9
            ElseIf test <= 5 Then
                .FullCtD = 8
            ElseIf test <= 10 Then
                .FullCtD = 7
            ElseIf test <= 15 Then
                .FullCtD = 6
            ElseIf test <= 25 Then
                .FullCtD = 5
            ElseIf test <= 50 Then
                .FullCtD = 4
            ElseIf test <= 80 Then
                .FullCtD = 3
            ElseIf test <= 95 Then
                .FullCtD = 2
            Else
                .FullCtD = 1
            End If
            .RecPoints = 0
            .SecondTournAppear = 0
            .SecondTournChamps = 0
            .ThirdTournAppear = 0
            .ThirdTournChamps = 0
            .FourthTournAppear = 0
            .FourthTournChamps = 0
            .SetFirstName(GetFirstName(True, "US"))
            .SetLastName(GetLastName(True, "US"))
            .SetCoachPassword("password")
            ' Random face and clothing. The photo is stored as the bare N.png name and also
            ' becomes sPhotoChosen, so a later save keeps it.
            test = (RandomRange(1, CoachEnd))
            .SetCoachPhoto(test & ".png")
            sPhotoChosen = test & ".png"
            .CoachStyle = (RandomRange(1, ClothesEnd))
            ' Every current skill (slot 1) starts at 20 before the rating is spent on them.
            .SetDefSkill(20, 1)
            .SetDevPlayer(20, 1)
            .SetOffSkill(20, 1)
            .SetRecruiting(20, 1)
            .SetScouting(20, 1)

            ' Rating above 100 becomes points to spread over the five skills, e.g. 300 leaves 200.
            rating = rating - 100
            ' First pass. A roll of 5 or less spends everything, 20 percent on each skill. Rolls
            ' 6–30 put up to 40 points into one skill chosen by the roll. Above 30, it adds 10 to
            ' each skill for 50 points, or, if fewer than 50 remain, adds a tenth to each and
            ' keeps half. Example: 200 points and a roll of 50 add 10 to each and leave 150.
            test = RandomRange(1, 100)
            If test <= 5 Then
                .SetDefSkill(.GetDefSkill(1) + Int(rating * 0.2), 1)
                .SetDevPlayer(.GetDevPlayer(1) + Int(rating * 0.2), 1)
                .SetOffSkill(.GetOffSkill(1) + Int(rating * 0.2), 1)
                .SetRecruiting(.GetRecruiting(1) + Int(rating * 0.2), 1)
                .SetScouting(.GetScouting(1) + Int(rating * 0.2), 1)
                rating = 0
            ElseIf test <= 10 Then
                If rating >= 40 Then
                    .SetDefSkill(.GetDefSkill(1) + 40, 1)
                    rating = rating - 40
                Else
                    .SetDefSkill(.GetDefSkill(1) + rating, 1)
                    rating = 0
                End If
            ElseIf test <= 15 Then
                If rating >= 40 Then
                    .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                    rating = rating - 40
                Else
                    .SetDevPlayer(.GetDevPlayer(1) + rating, 1)
                    rating = 0
                End If
            ElseIf test <= 20 Then
                If rating >= 40 Then
                    .SetOffSkill(.GetOffSkill(1) + 40, 1)
                    rating = rating - 40
                Else
                    .SetOffSkill(.GetOffSkill(1) + rating, 1)
                    rating = 0
                End If
            ElseIf test <= 25 Then
                If rating >= 40 Then
                    .SetRecruiting(.GetRecruiting(1) + 40, 1)
                    rating = rating - 40
                Else
                    .SetRecruiting(.GetRecruiting(1) + rating, 1)
                    rating = 0
                End If
            ElseIf test <= 30 Then
                If rating >= 40 Then
                    .SetScouting(.GetScouting(1) + 40, 1)
                    rating = rating - 40
                Else
                    .SetScouting(.GetScouting(1) + rating, 1)
                    rating = 0
                End If
            Else
                If rating >= 50 Then
                    .SetDefSkill(.GetDefSkill(1) + 10, 1)
                    .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                    .SetOffSkill(.GetOffSkill(1) + 10, 1)
                    .SetRecruiting(.GetRecruiting(1) + 10, 1)
                    .SetScouting(.GetScouting(1) + 10, 1)
                    rating = rating - 50
                Else
                    .SetDefSkill(.GetDefSkill(1) + Int(rating * 0.1), 1)
                    .SetDevPlayer(.GetDevPlayer(1) + Int(rating * 0.1), 1)
                    .SetOffSkill(.GetOffSkill(1) + Int(rating * 0.1), 1)
                    .SetRecruiting(.GetRecruiting(1) + Int(rating * 0.1), 1)
                    .SetScouting(.GetScouting(1) + Int(rating * 0.1), 1)
                    rating = Int(rating * 0.5)
                End If
            End If

            ' Second pass splits what is left by percentages in work(1..5) for recruiting,
            ' offence, defence, development and scouting. Recruiting draws 15–45 first, offence
            ' and defence follow in an order set by a coin roll, development takes part of the
            ' remainder and scouting the rest. A share that would lift a skill past 95 is cut to
            ' land near 95: with recruiting at 30, 150 points and 45 percent, 30 + 67 exceeds 95,
            ' so the share becomes Int(65 / 150 * 100) = 43.
            If rating >= 0 Then

                For i = 1 To 5
                    work(i) = 0
                Next

                test = RandomRange(15, 45)
                If .GetRecruiting(1) + Int(test / 100 * rating) <= 95 Then
                    work(1) = test
                Else
                    work(1) = Int(((95 - .GetRecruiting(1)) / rating) * 100)
                End If

                test = RandomRange(1, 100)
                If test <= 50 Then
                    ' The upper bound holds back 20 percent here, and 10 on the next draw, so the
                    ' later skills still get room.
                    test = RandomRange(1, 100 - work(1) - 20)
                    If .GetOffSkill(1) + Int(test / 100 * rating) <= 95 Then
                        work(2) = test
                    Else
                        work(2) = Int(((95 - .GetOffSkill(1)) / rating) * 100)
                    End If
                    test = RandomRange(1, 100 - work(1) - work(2) - 10)
                    If .GetDefSkill(1) + Int(test / 100 * rating) <= 95 Then
                        work(3) = test
                    Else
                        work(3) = Int(((95 - .GetDefSkill(1)) / rating) * 100)
                    End If

                Else
                    test = RandomRange(1, 100 - work(1) - 20)
                    If .GetDefSkill(1) + Int(test / 100 * rating) <= 95 Then
                        work(3) = test
                    Else
                        work(3) = Int(((95 - .GetDefSkill(1)) / rating) * 100)
                    End If
                    test = RandomRange(1, 100 - work(1) - work(3) - 10)
                    If .GetOffSkill(1) + Int(test / 100 * rating) <= 95 Then
                        work(2) = test
                    Else
                        work(2) = Int(((95 - .GetOffSkill(1)) / rating) * 100)
                    End If
                End If

                test = RandomRange(1, 100 - work(1) - work(2) - work(3))
                If .GetDevPlayer(1) + Int(test / 100 * rating) <= 95 Then
                    work(4) = test
                Else
                    work(4) = Int(((95 - .GetDevPlayer(1)) / rating) * 100)
                End If
                test = 100 - work(1) - work(2) - work(3) - work(4)
                If .GetScouting(1) + Int(test / 100 * rating) <= 95 Then
                    work(5) = test
                Else
                    work(5) = Int(((95 - .GetScouting(1)) / rating) * 100)
                End If

                ' Percentages lost to the 95 caps are handed back, 20 percent of the shortfall to
                ' each, rounded down; a shortfall of 12 adds 2 to each, so 2 of the 12 go unused.
                test = 100 - work(1) - work(2) - work(3) - work(4) - work(5)
                If test > 0 Then
                    work(1) = work(1) + Int(test * 0.2)
                    work(2) = work(2) + Int(test * 0.2)
                    work(3) = work(3) + Int(test * 0.2)
                    work(4) = work(4) + Int(test * 0.2)
                    work(5) = work(5) + Int(test * 0.2)
                End If

                .SetDefSkill(.GetDefSkill(1) + Int(rating * (work(3) / 100)), 1)
                .SetDevPlayer(.GetDevPlayer(1) + Int(rating * (work(4) / 100)), 1)
                .SetOffSkill(.GetOffSkill(1) + Int(rating * (work(2) / 100)), 1)
                .SetRecruiting(.GetRecruiting(1) + Int(rating * (work(1) / 100)), 1)
                .SetScouting(.GetScouting(1) + Int(rating * (work(5) / 100)), 1)

                rating = 0
            End If

            ' Current skills are capped at 100 after both passes.
            If .GetDefSkill(1) > 100 Then .SetDefSkill(100, 1)
            If .GetDevPlayer(1) > 100 Then .SetDevPlayer(100, 1)
            If .GetOffSkill(1) > 100 Then .SetOffSkill(100, 1)
            If .GetRecruiting(1) > 100 Then .SetRecruiting(100, 1)
            If .GetScouting(1) > 100 Then .SetScouting(100, 1)

            ' Potential (slot 2) is the current value raised by a drawn percentage: 0–10 for level
            ' 1, 5–15 for level 2, 0–15 otherwise. For example, 60 raised by 10 percent gives 66,
            ' and potential is then capped at 100.
            If level = 1 Then
                test = RandomRange(0, 10)
                .SetDefSkill(Int(.GetDefSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 10)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 10)
                .SetOffSkill(Int(.GetOffSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 10)
                .SetRecruiting(Int(.GetRecruiting(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 10)
                .SetScouting(Int(.GetScouting(1) * (1 + (test / 100))), 2)
            ElseIf level = 2 Then
                test = RandomRange(5, 15)
                .SetDefSkill(Int(.GetDefSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(5, 15)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (test / 100))), 2)
                test = RandomRange(5, 15)
                .SetOffSkill(Int(.GetOffSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(5, 15)
                .SetRecruiting(Int(.GetRecruiting(1) * (1 + (test / 100))), 2)
                test = RandomRange(5, 15)
                .SetScouting(Int(.GetScouting(1) * (1 + (test / 100))), 2)
            Else
                test = RandomRange(0, 15)
                .SetDefSkill(Int(.GetDefSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 15)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 15)
                .SetOffSkill(Int(.GetOffSkill(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 15)
                .SetRecruiting(Int(.GetRecruiting(1) * (1 + (test / 100))), 2)
                test = RandomRange(0, 15)
                .SetScouting(Int(.GetScouting(1) * (1 + (test / 100))), 2)
            End If

            If .GetDefSkill(2) > 100 Then .SetDefSkill(100, 2)
            If .GetDevPlayer(2) > 100 Then .SetDevPlayer(100, 2)
            If .GetOffSkill(2) > 100 Then .SetOffSkill(100, 2)
            If .GetRecruiting(2) > 100 Then .SetRecruiting(100, 2)
            If .GetScouting(2) > 100 Then .SetScouting(100, 2)

            ' Clears all 50 pipeline slots.
            For i = 1 To 50
                .SetPipeline(0, i)
            Next

            .Rotation = RandomRange(2, 7)
            .ScoutPoints = 0
            .Sweet16s = 0
            .TeamID = 0
            ' Temper is weighted toward the middle: 5 and 6 take rolls 21–60, while 10 needs a
            ' roll of 1.
            test = RandomRange(1, 100)

            If test <= 1 Then
                .Temper = 10
            ElseIf test <= 4 Then
                .Temper = 9
            ElseIf test <= 10 Then
                .Temper = 8
            ElseIf test <= 20 Then
                .Temper = 7
            ElseIf test <= 40 Then
                .Temper = 6
            ElseIf test <= 60 Then
                .Temper = 5
            ElseIf test <= 75 Then
                .Temper = 4
            ElseIf test <= 85 Then
                .Temper = 3
            ElseIf test <= 95 Then
                .Temper = 2
            Else
                .Temper = 1
            End If

            ' TransOff is the complement of NormalOff, e.g. 65 leaves 35.
            .TransOff = 100 - .NormalOff
            .TwentyWinSeasons = 0
            ' UniqueCID takes the next league-wide number, and the counter is advanced only after
            ' the coach is added.
            .UniqueCID = League.TotalCIDs + 1

        End With

        CoachList.Add(newCoach)

        League.TotalCIDs = League.TotalCIDs + 1

        ' Rebuild the dropdown so the new coach appears in its sorted position.
        webui.html("#ddselectcoach", getCoaches(), False)
        o.Add("cid", iCID)
        Return o
    End Function

    ''' <summary>
    ''' Writes the form back into the coach at iCID, so loadEditCoach or loadNewCoach must have run
    ''' first; the photo comes from sPhotoChosen, not the form. Keys: i1 style, s1 and s2 first and
    ''' last name, i2 age, i3 to i15 the thirteen personality and philosophy values, i16 to i25 the
    ''' ten skills. Returns the ID under cid.
    ''' </summary>
    Public Function loadSaveCoach(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim o As New System.Collections.Generic.Dictionary(Of String, Object)
        Dim iStyle As Integer
        Dim lname As String
        Dim fname As String
        Dim iAge As String
        Dim phil(13) As Integer
        Dim skill(10) As Integer
        Dim tmpCoach As clsCoach

        ' Style is read only when i1 is present; otherwise iStyle stays 0, which loadEditCoach
        ' later shows as style 1 for fac/ photos and as no clothing for others.
        If getValueFromJSDataObject(jsonObj, "i1", Nothing) <> Nothing Then iStyle = CInt(getValueFromJSDataObject(jsonObj, "i1", Nothing))
        fname = CStr(getValueFromJSDataObject(jsonObj, "s1", Nothing))
        lname = CStr(getValueFromJSDataObject(jsonObj, "s2", Nothing))
        iAge = CStr(getValueFromJSDataObject(jsonObj, "i2", Nothing))

        ' phil(1..13) come from i3 to i15 (i = 1 reads i3, i = 13 reads i15); the order must match
        ' the assignments below and the page fields.
        For i = 1 To 13
            phil(i) = CInt(getValueFromJSDataObject(jsonObj, "i" & (i + 2), Nothing))
        Next

        ' skill(1..10) come from i16 to i25: first the five current values, then the five
        ' potential values, each in offence, defence, recruiting, scouting, development order.
        For i = 1 To 10
            skill(i) = CInt(getValueFromJSDataObject(jsonObj, "i" & (i + 15), Nothing))
        Next

        tmpCoach = CoachList(iCID)
        tmpCoach.SetCoachPhoto(sPhotoChosen)
        tmpCoach.CoachStyle = iStyle
        tmpCoach.SetFirstName(fname)
        tmpCoach.SetLastName(lname)
        tmpCoach.CoachAge = CInt(iAge)
        tmpCoach.Ambition = phil(1)
        tmpCoach.Academics = phil(2)
        tmpCoach.Discipline = phil(3)
        tmpCoach.Integrity = phil(4)
        tmpCoach.Temper = phil(5)
        tmpCoach.PlayerPref = phil(6)
        tmpCoach.Rotation = phil(7)
        tmpCoach.OffPace = phil(8)
        tmpCoach.CrashOffReb = phil(9)
        tmpCoach.DefIntensity = phil(10)
        tmpCoach.CrashDefReb = phil(11)
        tmpCoach.FullCtD = phil(12)
        tmpCoach.ZoneD = phil(13)

        tmpCoach.SetOffSkill(skill(1), 1)
        tmpCoach.SetDefSkill(skill(2), 1)
        tmpCoach.SetRecruiting(skill(3), 1)
        tmpCoach.SetScouting(skill(4), 1)
        tmpCoach.SetDevPlayer(skill(5), 1)
        tmpCoach.SetOffSkill(skill(6), 2)
        tmpCoach.SetDefSkill(skill(7), 2)
        tmpCoach.SetRecruiting(skill(8), 2)
        tmpCoach.SetScouting(skill(9), 2)
        tmpCoach.SetDevPlayer(skill(10), 2)

        o.Add("cid", iCID)
        Return o
    End Function

End Class
