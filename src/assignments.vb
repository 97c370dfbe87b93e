' Drives a staff-assignment page: on load it records which form is active and fills the header
' regions with the league name (plus logo when the file exists) and today's date. returnItems is
' the data source for the page script. It writes coach photos and names straight into the page
' through webui.html and returns a dictionary holding flags, star ratings, the team colour and the
' current assignments. loadSaveChanges writes three assignment values back to the loaded team.
' Both methods index TeamList by League.TeamLoaded, and sColor is cached on the instance between
' calls.
Imports ElectricUI
Imports System.Collections.Specialized

Public Class assignments
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team colour sent to the page. It is filled on the first returnItems call that finds it
    ''' blank, and later calls reuse it as it stands.
    ''' </summary>
    Private sColor As String
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        ' The current form name must be copied into sLastForm before it is overwritten; swapping
        ' these two lines would lose the previous form.
        sLastForm = sActiveForm
        sActiveForm = "Assign"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        Dim sLeague As String = League.GetLeagueName()
        Dim sDate As String
        ' The logo is shown only if its file exists in the assn subfolder; otherwise the centre
        ' region gets the league name alone.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeague)
        Else
            webui.setCenterWindowRegion(sLeague)
        End If
        ' The right region always gets the date, whichever branch ran above.
        sDate = GetToday()
        webui.setRightWindowRegion(sDate)
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Every branch adds the same keys, so the result always has ishuman, hasC1 to hasC3, rating1
    ''' to rating15, color and assign1 to assign3. Photos and names are not in the dictionary; they
    ''' are pushed into the page elements as side effects.
    ''' </summary>
    Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim retval As New Dictionary(Of String, Object)
        Dim sDecision As String
        Dim iID As Integer
        Dim iTemp As Integer
        Dim iStar As Integer

        ' In VB, comparing a String to Nothing with = treats Nothing as empty. Together, these
        ' tests catch null, empty and single-space values. With no team loaded (TeamLoaded 0 or
        ' less) the colour falls back to black.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' "N" only when a user is loaded (UserLoaded above 0) and that user is not the team's
        ' coach in position 1. A UserLoaded of 0 or less always yields "Y".
        If UserLoaded <> TeamList.Item(League.TeamLoaded).GetCoachID(1) And UserLoaded > 0 Then
            retval.Add("ishuman", "N")
        Else
            retval.Add("ishuman", "Y")
        End If

        'coach 1
        If TeamList.Item(League.TeamLoaded).GetCoachID(2) > 0 Then
            ' Team coach position 2 fills display slot 1 and ratings 1 to 5. Position 3 fills slot
            ' 2 and ratings 6 to 10, and position 4 fills slot 3 and ratings 11 to 15; the three
            ' blocks differ only in these indexes and element ids.
            retval.Add("hasC1", "Y")
            With CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2))
                sDecision = "disk://graphics/coaches/" & .GetCoachPhoto
                webui.html("#imgstaffpic1", "<img src='" & sDecision & "' style='max-width:120px; max-height:88px'>", False)

                ' Photos whose path starts with "fac/" get a clothes image layered on top, named
                ' by CoachStyle. For example, style 3 gives clothes/3.png, and a style of 0 or
                ' less falls back to 1.png. Any other photo clears the clothes image.
                If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        sDecision = CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2)).CoachStyle & ".png"
                        webui.html("#imgclothespic1", "<img src='disk://graphics/coaches/clothes/" & sDecision & "' style='max-width:120px; max-height:88px'>", False)
                    Else
                        webui.html("#imgclothespic1", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic1", "<img src=''>", False)
                End If

                ' The coachID attribute on the link carries the coach's id into the page next to
                ' the displayed name.
                webui.html("#coach1name", "<a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)

                ' All five ratings read index 1 of each skill and map it to 1 to 5 stars. Per slot
                ' the order is offence, defence, scouting, recruiting, then player development.
                iTemp = .GetOffSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating1", iStar)

                iTemp = .GetDefSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating2", iStar)

                iTemp = .GetScouting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating3", iStar)

                iTemp = .GetRecruiting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating4", iStar)

                iTemp = .GetDevPlayer(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating5", iStar)
            End With
        Else
            ' An empty slot shows the default photo and reports 0 for each rating, a value
            ' GetStarRating never returns, so the page can tell an empty slot from a one-star
            ' coach.
            retval.Add("hasC1", "N")
            webui.html("#imgstaffpic1", "<img src='disk://graphics/coaches/default.png' style='max-width:120px; max-height:88px'>", False)
            webui.html("#imgclothespic1", "<img src=''>", False)
            retval.Add("rating1", 0)
            retval.Add("rating2", 0)
            retval.Add("rating3", 0)
            retval.Add("rating4", 0)
            retval.Add("rating5", 0)
        End If

        'coach 2
        If TeamList.Item(League.TeamLoaded).GetCoachID(3) > 0 Then
            ' Same layout as slot 1, using team coach position 3 and ratings 6 to 10.
            retval.Add("hasC2", "Y")
            With CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(3))
                sDecision = "disk://graphics/coaches/" & .GetCoachPhoto
                webui.html("#imgstaffpic2", "<img src='" & sDecision & "' style='max-width:120px; max-height:88px'>", False)

                If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        sDecision = CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(3)).CoachStyle & ".png"
                        webui.html("#imgclothespic2", "<img src='disk://graphics/coaches/clothes/" & sDecision & "' style='max-width:120px; max-height:88px'>", False)
                    Else
                        webui.html("#imgclothespic2", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic2", "<img src=''>", False)
                End If

                webui.html("#coach2name", "<a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)

                iTemp = .GetOffSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating6", iStar)

                iTemp = .GetDefSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating7", iStar)

                iTemp = .GetScouting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating8", iStar)

                iTemp = .GetRecruiting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating9", iStar)

                iTemp = .GetDevPlayer(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating10", iStar)
            End With
        Else
            retval.Add("hasC2", "N")
            webui.html("#imgstaffpic2", "<img src='disk://graphics/coaches/default.png' style='max-width:120px; max-height:88px'>", False)
            webui.html("#imgclothespic2", "<img src=''>", False)
            retval.Add("rating6", 0)
            retval.Add("rating7", 0)
            retval.Add("rating8", 0)
            retval.Add("rating9", 0)
            retval.Add("rating10", 0)
        End If

        'coach 3
        If TeamList.Item(League.TeamLoaded).GetCoachID(4) > 0 Then
            ' Same layout as slot 1, using team coach position 4 and ratings 11 to 15.
            retval.Add("hasC3", "Y")
            With CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(4))
                sDecision = "disk://graphics/coaches/" & .GetCoachPhoto
                webui.html("#imgstaffpic3", "<img src='" & sDecision & "' style='max-width:120px; max-height:88px'>", False)

                If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        sDecision = CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(4)).CoachStyle & ".png"
                        webui.html("#imgclothespic3", "<img src='disk://graphics/coaches/clothes/" & sDecision & "' style='max-width:120px; max-height:88px'>", False)
                    Else
                        webui.html("#imgclothespic3", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic3", "<img src=''>", False)
                End If

                webui.html("#coach3name", "<a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)

                iTemp = .GetOffSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating11", iStar)

                iTemp = .GetDefSkill(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating12", iStar)

                iTemp = .GetScouting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating13", iStar)

                iTemp = .GetRecruiting(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating14", iStar)

                iTemp = .GetDevPlayer(1)
                iStar = GetStarRating(iTemp)
                retval.Add("rating15", iStar)
            End With
        Else
            retval.Add("hasC3", "N")
            webui.html("#imgstaffpic3", "<img src='disk://graphics/coaches/default.png' style='max-width:120px; max-height:88px'>", False)
            webui.html("#imgclothespic3", "<img src=''>", False)
            retval.Add("rating11", 0)
            retval.Add("rating12", 0)
            retval.Add("rating13", 0)
            retval.Add("rating14", 0)
            retval.Add("rating15", 0)
        End If

        retval.Add("color", sColor)

        ' Assignment positions 1 to 3 go out as assign1 to assign3, the same keys loadSaveChanges
        ' reads back, so the page can post them unchanged.
        iID = TeamList.Item(League.TeamLoaded).GetAssignedCoach(1)
        retval.Add("assign1", iID)

        iID = TeamList.Item(League.TeamLoaded).GetAssignedCoach(2)
        retval.Add("assign2", iID)

        iID = TeamList.Item(League.TeamLoaded).GetAssignedCoach(3)
        retval.Add("assign3", iID)

        Return retval
    End Function

    ''' <summary>
    ''' Bands are: 30 or less gives 1, 31 to 54 gives 2, 55 to 74 gives 3, 75 to 89 gives 4, and 90
    ''' or more gives 5. Only the first bound is inclusive; for example, 54 gives 2 and 55 gives 3,
    ''' while 30 gives 1 and 31 gives 2.
    ''' </summary>
    Private Function GetStarRating(iRating As Integer) As Integer
        Dim iReturn As Integer

        If iRating <= 30 Then
            iReturn = 1
        ElseIf iRating < 55 Then
            iReturn = 2
        ElseIf iRating < 75 Then
            iReturn = 3
        ElseIf iRating < 90 Then
            iReturn = 4
        Else
            iReturn = 5
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Reads the three values the page posts under assign1 to assign3 and stores each in the
    ''' matching team assignment position 1 to 3. Nothing is returned to the page.
    ''' </summary>
    Function loadSaveChanges(webui As WebUI, jsonObj As Object) As Object
        Dim iStaff1 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "assign1", Nothing)
        Dim iStaff2 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "assign2", Nothing)
        Dim iStaff3 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "assign3", Nothing)

        TeamList.Item(League.TeamLoaded).SetAssignedCoach(iStaff1, 1)
        TeamList.Item(League.TeamLoaded).SetAssignedCoach(iStaff2, 2)
        TeamList.Item(League.TeamLoaded).SetAssignedCoach(iStaff3, 3)

        Return Nothing
    End Function

End Class
