''' <summary>
''' Serves the recruit class rankings page: a table of recruiting classes for the whole league or
''' one conference, and a table of one team's committed recruits. OnLoadEnd fills the header regions
''' and the conference dropdown, and sets the default filter from the loaded team. loadPageItems
''' hands that filter back. loadRankings reads the chosen conference from its JS data object,
''' refreshes the shared RR ranking arrays when the game date has moved, and builds the rows.
''' iShowConf is the state these methods share, so OnLoadEnd has to run before loadPageItems for the
''' default to mean anything. loadShowTeamRecruits stands alone: it scans RecruitList and the
''' Signings table for one team ID.
''' </summary>
Public Class recruitrankings
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Conference filter, where 0 means the entire league. OnLoadEnd sets it from the loaded team,
    ''' loadPageItems returns it, and each loadRankings call overwrites it with the "iConf" value.
    ''' </summary>
    Private iShowConf As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        ' The previous form name is saved before sActiveForm is overwritten; reversing these two
        ' lines would lose it.
        sLastForm = sActiveForm
        sActiveForm = "RecruitRankings"
        UseCardOrder = False

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        Dim sLogoString As String
        Dim sToday As String

        sLogoString = League.GetLeagueName()
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sLogoString)
        Else
            webui.setCenterWindowRegion(sLogoString)
        End If

        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        ' getConfs does not read iShowConf, so the dropdown can be filled before the default
        ' conference is chosen.
        webui.html("#ddselectconf", getConfs(), False)

        ' A TeamLoaded above 0 defaults the filter to that team's conference. Otherwise it is 0,
        ' which matches the "Entire League" item that getConfs emits.
        If League.TeamLoaded > 0 Then
            iShowConf = TeamList(League.TeamLoaded).ConferenceID
        Else
            iShowConf = 0
        End If

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns dropdown item HTML sorted by conference name. The parallel arrays run from index 0
    ''' to 35 and are filled from index 1, so slot 0 is unused and ConferenceList.Count must not
    ''' exceed 35.
    ''' </summary>
    Private Function getConfs()

        Dim result As System.Text.StringBuilder
        result = New System.Text.StringBuilder

        Dim sConfs(35) As String
        Dim iConfs(35) As Integer
        Dim sTemp As String
        Dim iTemp As Integer
        Dim i, j As Integer

        For i = 1 To ConferenceList.Count
            sConfs(i) = ConferenceList.Item(i).GetConfName
            iConfs(i) = ConferenceList.Item(i).ConferenceID
        Next i

        ' Bubble sort with Count passes over adjacent pairs. Each swap moves the name and the ID
        ' together so they stay paired; for example ("West",4),("East",2) becomes
        ' ("East",2),("West",4).
        For i = 1 To ConferenceList.Count
            For j = 1 To ConferenceList.Count - 1
                If sConfs(j) > sConfs(j + 1) Then
                    sTemp = sConfs(j)
                    sConfs(j) = sConfs(j + 1)
                    sConfs(j + 1) = sTemp

                    iTemp = iConfs(j)
                    iConfs(j) = iConfs(j + 1)
                    iConfs(j + 1) = iTemp
                End If
            Next
        Next i

        ' The data-value of 0 is the league-wide choice, the same value loadRankings treats as no
        ' conference filter.
        result.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> Entire League</div>")

        For i = 1 To ConferenceList.Count
            ' The sorted IDs are passed back into ConferenceList.Item, so each conference ID must
            ' also work as a key into that list.
            result.Append("<div Class='item' data-value='" & iConfs(i) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfs(i)).GetLogoPath() & "'>" & ConferenceList.Item(iConfs(i)).GetConfName() & "</div>")
        Next i

        getConfs = result.ToString

    End Function

    ''' <summary>
    ''' Returns the current filter under "conf" so the page can preselect the dropdown.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim result As New Dictionary(Of String, Object)

        result.Add("conf", iShowConf)

        Return result
    End Function

    Public Function loadRankings(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim result As System.Text.StringBuilder
        result = New System.Text.StringBuilder

        Dim i, j As Integer

        Dim dAvgStars As Double

        Dim iPosInConf As Integer
        Dim iTemp As Integer
        Dim bTemp As Boolean
        Dim sRecruitString As String
        Dim sStarArray(6) As String


        'SHOWING ALL RECRUITING CLASSES
        iShowConf = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iConf", Nothing)

        ' A league-wide view passes 1000 to ShowLeagueBanner in place of a conference ID.
        If iShowConf = 0 Then
            ShowLeagueBanner(1000, "Recruit Class Rankings")
        Else
            ShowLeagueBanner(iShowConf, "Recruit Class Rankings")
        End If

        ' The ranking arrays are rebuilt only when RRLastDate differs from the game date. Repeated
        ' loads on the same date reuse RRTeam, RRCreds, RRStars and RRRecruits.
        If RRLastDate <> League.GameDate Then
            GetRecruitingRanks()
        End If

        ' The hidden-looking pid column carries the team ID for each row.
        result.Append("<thead><tr><th>pid</th><th>RANK</th><th>TEAM</th><th>TOTAL</th><th style='text-align:center'>5 STARS</th><th style='text-align:center'>4 STARS</th><th style='text-align:center'>3 STARS</th><th style='text-align:center'>2 STARS</th><th style='text-align:center'>1 STAR</th><th>POINTS</th><th style='text-align:center; color:#FF5F00'>NXT 150</th></tr></thead>")

        result.Append("<tbody>")

        ' Walks the league-wide order RRTeam(1..TeamList.Count) and keeps only teams in the chosen
        ' conference, so ranks restart within it. Teams at league ranks 3, 7 and 12 show as 1, 2
        ' and 3.
        If iShowConf > 0 Then
            iPosInConf = 0

            For i = 1 To TeamList.Count
                iTemp = RRTeam(i)
                bTemp = False

                ' Linear membership scan; bTemp becomes True on any match in the conference's team
                ' slots.
                For j = 1 To ConferenceList.Item(iShowConf).NumTeams
                    If ConferenceList.Item(iShowConf).GetTeams(j) = iTemp Then bTemp = True
                Next j

                If bTemp = True Then
                    iPosInConf = iPosInConf + 1

                    ' RRCreds is indexed by rank position i, while RRRecruits and RRStars are
                    ' indexed by the team ID RRTeam(i). Points are credits divided by 75, so 300
                    ' credits shows as 4.0.
                    dAvgStars = (RRCreds(i) / 75)

                    If RRRecruits(RRTeam(i)) = 1 Then
                        sRecruitString = RRRecruits(RRTeam(i)) & " Commit"
                    Else
                        sRecruitString = RRRecruits(RRTeam(i)) & " Commits"
                    End If

                    ' Label colour by count for star levels 1 to 5: 0 is black, 1 red, 2 olive,
                    ' and 3 or more green.
                    For j = 1 To 5
                        If RRStars(RRTeam(i), j) = 0 Then
                            sStarArray(j) = "<a class='ui tiny black inverted label'>0</a>"
                        ElseIf RRStars(RRTeam(i), j) = 1 Then
                            sStarArray(j) = "<a class='ui tiny red inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                        ElseIf RRStars(RRTeam(i), j) = 2 Then
                            sStarArray(j) = "<a class='ui tiny olive inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                        ElseIf RRStars(RRTeam(i), j) > 2 Then
                            sStarArray(j) = "<a class='ui tiny green inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                        End If
                    Next j

                    ' The loop has just ended, so j is 6 here and this fills slot 6, the NXT 150
                    ' column, from RRStars level 6.
                    If RRStars(RRTeam(i), 6) > 0 Then
                        sStarArray(j) = "<a class='ui tiny inverted label' style='background-color:#FF5F00'>" & RRStars(RRTeam(i), 6) & "</a>"
                    Else
                        sStarArray(j) = "<a class='ui tiny black inverted label'>0</a>"
                    End If

                    ' Star columns are written from 5 stars down to 1, matching the header order.
                    result.Append("<tr><td>" & RRTeam(i) & "</td><td>" & iPosInConf & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(RRTeam(i)).GetLogoPath() & "' height='15px' width='15px'> <a teamID = " & RRTeam(i) & " class ='team-link'>" & TeamList.Item(RRTeam(i)).GetSchoolName & "</a></td><td>" & sRecruitString & "</td><td style='text-align:center'>" & sStarArray(5) & "</td><td style='text-align:center'>" & sStarArray(4) & "</td><td style='text-align:center'>" & sStarArray(3) & "</td><td style='text-align:center'>" & sStarArray(2) & "</td><td style='text-align:center'>" & sStarArray(1) & "</td><td>" & Format(dAvgStars, "0.0") & "</td><td style='text-align:center'>" & sStarArray(6) & "</td></tr>")

                End If
            Next i
        Else
            ' With no conference filter, the rank shown is simply the position i in RRTeam.
            For i = 1 To TeamList.Count

                dAvgStars = (RRCreds(i) / 75)

                If RRRecruits(RRTeam(i)) = 1 Then
                    sRecruitString = RRRecruits(RRTeam(i)) & " Commit"
                Else
                    sRecruitString = RRRecruits(RRTeam(i)) & " Commits"
                End If

                For j = 1 To 5
                    If RRStars(RRTeam(i), j) = 0 Then
                        sStarArray(j) = "<a class='ui tiny black inverted label'>0</a>"
                    ElseIf RRStars(RRTeam(i), j) = 1 Then
                        sStarArray(j) = "<a class='ui tiny red inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                    ElseIf RRStars(RRTeam(i), j) = 2 Then
                        sStarArray(j) = "<a class='ui tiny olive inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                    ElseIf RRStars(RRTeam(i), j) > 2 Then
                        sStarArray(j) = "<a class='ui tiny green inverted label'>" & RRStars(RRTeam(i), j) & "</a>"
                    End If
                Next j

                If RRStars(RRTeam(i), 6) > 0 Then
                    ' As in the conference branch, j equals 6 after the loop, so this sets the NXT
                    ' 150 slot.
                    sStarArray(j) = "<a class='ui tiny inverted label' style='background-color:#FF5F00'>" & RRStars(RRTeam(i), 6) & "</a>"
                Else
                    sStarArray(j) = "<a class='ui tiny black inverted label'>0</a>"
                End If

                result.Append("<tr><td>" & RRTeam(i) & "</td><td>" & i & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(RRTeam(i)).GetLogoPath() & "' height='15px' width='15px'> <a teamID = " & RRTeam(i) & " class ='team-link'>" & TeamList.Item(RRTeam(i)).GetSchoolName & "</a></td><td>" & sRecruitString & "</td><td style='text-align:center'>" & sStarArray(5) & "</td><td style='text-align:center'>" & sStarArray(4) & "</td><td style='text-align:center'>" & sStarArray(3) & "</td><td style='text-align:center'>" & sStarArray(2) & "</td><td style='text-align:center'>" & sStarArray(1) & "</td><td>" & Format(dAvgStars, "0.0") & "</td><td style='text-align:center'>" & sStarArray(6) & "</td></tr>")
            Next i
        End If

        result.Append("</tbody>")

        loadRankings = result.ToString

    End Function

    ''' <summary>
    ''' Builds the recruit rows for the team ID read from "iTeam". It checks every recruit in
    ''' RecruitList and keeps those whose CommittedTeam matches.
    ''' </summary>
    Public Function loadShowTeamRecruits(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim result As System.Text.StringBuilder
        result = New System.Text.StringBuilder

        Dim i, j As Integer
        Dim sImageCode As String
        Dim sImageSource As String
        Dim sSigningTypeText As String
        Dim sHomeTown As String

        Dim dbReturn As New List(Of Dictionary(Of String, Object))
        Dim tempRecruit As clsRecruit

        Dim iRatingStarCodeValue As Integer
        Dim iRecruitRating As String
        Dim sRatings As String

        i = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)

        result.Append("<thead><tr><th style='width:40%'>" & UCase(TeamList.Item(i).GetSchoolName) & " RECRUITS</th><th style='width:40%'>RECRUIT INFORMATION</th><th style='width:20%'> </th></tr></thead>")

        result.Append("<tbody>")

        For j = 1 To RecruitList.Count
            tempRecruit = RecruitList.Item(j)
            If tempRecruit.CommittedTeam = i Then
                ' The Signings query keys on j, the recruit's position in RecruitList. Row 0 is
                ' read without a count check, so every committed recruit needs at least one
                ' Signings row.
                dbReturn = g_gameDB.loadDataListSQL("SELECT * FROM Signings WHERE Recruit = " & j)
                ' "V" maps to Verbal, "S" to Signed, and anything else to an empty label.
                If dbReturn(0)("Type") = "V" Then
                    sSigningTypeText = "Verbal"
                ElseIf dbReturn(0)("Type") = "S" Then
                    sSigningTypeText = "Signed"
                Else
                    sSigningTypeText = ""
                End If

                'PLAYER PHOTO
                If tempRecruit.GetPhoto.Substring(0, 4) = "fac/" Or tempRecruit.GetPhoto = "default.png" Then
                    ' Generated photos (names starting "fac/") and default.png get the committed
                    ' team's jersey layered on top, falling back to FA.png when that team's jersey
                    ' file is absent. Substring(0, 4) requires photo names of at least four
                    ' characters. Other photos get an empty jersey source.
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(tempRecruit.CommittedTeam).GetLogoPath()) = True Then
                        sImageSource = "disk://graphics/players/jerseys/" & TeamList.Item(tempRecruit.CommittedTeam).GetLogoPath()
                    Else
                        sImageSource = "disk://graphics/players/jerseys/FA.png"
                    End If

                Else
                    sImageSource = ""
                End If


                'PLAYER PHOTO
                sImageCode = ""
                ' The photo and jersey images sit in sibling divs inside one parent, so the page's
                ' CSS can overlay them. The jersey image is emitted even when its source is empty.
                sImageCode = sImageCode & "<div class='image'>"

                'PARENT DIV
                sImageCode = sImageCode & "<div class='parent'>"

                'INSERT PHOTO
                sImageCode = sImageCode & "<div class='imgPhoto'>"
                sImageCode = sImageCode & "<image src='disk://graphics/players/" & tempRecruit.GetPhoto() & "' style='max-width:112px; max-height:82px';>"
                sImageCode = sImageCode & "</div>"

                'INSERT JERSEY
                sImageCode = sImageCode & "<div class='imgJersey'>"
                sImageCode = sImageCode & "<image src='" & sImageSource & "' style='max-width:112px; max-height:82px'>"
                sImageCode = sImageCode & "</div>"

                'END PARENT DIV
                sImageCode = sImageCode & "</div>"

                sImageCode = sImageCode & "</div>"


                'HANDLE DIFFERENTLY IF FROM INTERNATION OR STATE OF ORIGIN
                If tempRecruit.Country = 1 Then
                    ' Country 1 shows both town and state; any other country shows only the
                    ' GetHomeState value.
                    sHomeTown = tempRecruit.GetHomeTown() & ", " & tempRecruit.GetHomeState()
                Else
                    sHomeTown = tempRecruit.GetHomeState()
                End If


                ' WSSN rank tiers: 1–25 gives 10, 26–125 gives 8, 126–400 gives 6, 401–800 gives
                ' 4, and 801–1800 gives 2. Unranked (0) or above 1800 gives 0. Rank 130 therefore
                ' yields 6.
                If tempRecruit.GetWSSNRank(1) > 0 And tempRecruit.GetWSSNRank(1) <= 25 Then
                    iRatingStarCodeValue = 10
                ElseIf tempRecruit.GetWSSNRank(1) > 25 And tempRecruit.GetWSSNRank(1) <= 125 Then
                    iRatingStarCodeValue = 8
                ElseIf tempRecruit.GetWSSNRank(1) > 125 And tempRecruit.GetWSSNRank(1) <= 400 Then
                    iRatingStarCodeValue = 6
                ElseIf tempRecruit.GetWSSNRank(1) > 400 And tempRecruit.GetWSSNRank(1) <= 800 Then
                    iRatingStarCodeValue = 4
                ElseIf tempRecruit.GetWSSNRank(1) > 800 And tempRecruit.GetWSSNRank(1) <= 1800 Then
                    iRatingStarCodeValue = 2
                Else
                    iRatingStarCodeValue = 0
                End If

                ' The "#rank" text appears only for ranked recruits, while the signing text is
                ' appended in both cases.
                If tempRecruit.GetWSSNRank(1) > 0 Then
                    iRecruitRating = "(WSSN : #" & tempRecruit.GetWSSNRank(1) & ") " & sSigningTypeText
                Else
                    iRecruitRating = "" & sSigningTypeText
                End If

                sRatings = GetRatingStarCode(iRatingStarCodeValue) & " / " & iRecruitRating

                ' The extra image column is filled only when the recruit has a national rank above
                ' 0; otherwise the third cell is empty.
                If tempRecruit.GetNationalRank(1) > 0 Then
                    result.Append("<tr><td>" & sImageCode & "</td><td><a recruitID=" & tempRecruit.RecruitID & " class='recruit-link'>" & tempRecruit.GetFirstName & " " & tempRecruit.GetLastName & "</a><br>" & ConvertPosition(tempRecruit.Position) & " / " & tempRecruit.GetDisplayHeight & " / " & tempRecruit.Weight & " lbs / " & sHomeTown & "<br>" & sRatings & "</td><td><img src='exe://incomingrecruits/nxthoops.png' style='max-height:82px; max-width:77px'></td></tr>")
                Else
                    result.Append("<tr><td>" & sImageCode & "</td><td><a recruitID=" & tempRecruit.RecruitID & " class='recruit-link'>" & tempRecruit.GetFirstName & " " & tempRecruit.GetLastName & "</a><br>" & ConvertPosition(tempRecruit.Position) & " / " & tempRecruit.GetDisplayHeight & " / " & tempRecruit.Weight & " lbs / " & sHomeTown & "<br>" & sRatings & "</td><td></td></tr>")
                End If
            End If

        Next j

        result.Append("</tbody>")

        loadShowTeamRecruits = result.ToString
    End Function

End Class
