' Builds a tournament-watch page with three parts: a team picker sorted by name, one team's played
' games split into four groups by opponent NET rank and game location, and a projected 68-team
' field with the next teams left out. OnLoadEnd fills the header and picker. Only while
' League.GameDate lies between 277 and 315 does it run CalculateBubble, which fills the three
' class arrays before ShowBubble renders them into #bubblein and #bubbleout. CalculateBubble picks
' one automatic qualifier per conference, then ranks every team by a computed score and fills the
' remaining places in score order. loadTeamSheet works on its own from a team ID in a page-script
' object and writes its four game groups straight into #netquadgrid1 to #netquadgrid4.
Imports ElectricUI
Public Class quads
Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team IDs of the projected field in slots 1 to 68, in descending score order, written by
    ''' CalculateBubble and read by ShowBubble; slot 0 is not used.
    ''' </summary>
    Dim iMainTeams(68) As Integer
    ''' <summary>
    ''' Team IDs of the highest-scoring teams left out of the field, slots 1 to 32 in score order;
    ''' ShowBubble shows only the first 25.
    ''' </summary>
    Dim iSecondTeams(32) As Integer
    ''' <summary>
    ''' Team ID of each conference's automatic qualifier, stored by the conference's position in
    ''' ConferenceList; ShowBubble reads it back by the team's ConferenceID, so the green label
    ''' depends on the two coinciding.
    ''' </summary>
    Dim iAuto(33) As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The previous form is saved before this page is marked active, so these two assignments
        ' must stay in this order.
        sLastForm = sActiveForm
        sActiveForm = "Quads"

        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub


    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sCaption, sName As String
        Dim sToday As String

        sName = League.GetLeagueName()
        ' The league logo is drawn beside the name only when its file exists under the assn logo
        ' folder; otherwise the region gets the name alone.
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sName)
        Else
            webui.setCenterWindowRegion(sName)
        End If
        sToday = GetToday()
        webui.setRightWindowRegion(sToday)
        ' Fills the team picker with the name-sorted items built by getTeams.
        webui.html("#ddselectquadteam", getTeams(), False)

        ShowLeagueBanner(1000, "Tournament Watch")

        ' Outside game dates 277 to 315 the arrays are not recalculated and ShowBubble only
        ' empties both lists; inside that window CalculateBubble must run first because ShowBubble
        ' reads the arrays it fills.
        If League.GameDate < 277 Or League.GameDate > 315 Then
            ShowBubble()
            Exit Sub
        End If
        CalculateBubble()
        ShowBubble()

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    ''' <summary>
    ''' Hands the currently loaded team ID back to the page script under the key iTeam.
    ''' </summary>
    Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Return New Dictionary(Of String, Object) From {
                {"iTeam", League.TeamLoaded}
            }
    End Function

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Returns picker items for every team, ordered by school and mascot name, each carrying the
    ''' team ID in data-value together with its logo.
    ''' </summary>
    Private Function getTeams()
        Dim ss As New Text.StringBuilder
        ' Arrays are used from index 1 and sized for at most 363 teams.
        Dim sTeams(363) As String
        Dim iTeamID(363), i, j As Integer
        Dim sTeam, sID As String

        For i = 1 To TeamList.Count()
            sTeams(i) = TeamList.Item(i).GetSchoolName() & " " & TeamList.Item(i).GetMascotName()
            iTeamID(i) = TeamList.Item(i).TeamID
        Next
        ' Bubble sort with Count full passes; names compare with the Visual Basic string operator,
        ' and each swap moves the matching ID so names and IDs stay paired.
        For i = 1 To TeamList.Count()
            For j = 1 To TeamList.Count() - 1
                If sTeams(j) > sTeams(j + 1) Then
                    sTeam = sTeams(j)
                    sTeams(j) = sTeams(j + 1)
                    sTeams(j + 1) = sTeam
                    ' The ID passes through a String temporary and is converted back to Integer on
                    ' the assignment two lines down.
                    sID = iTeamID(j)
                    iTeamID(j) = iTeamID(j + 1)
                    iTeamID(j + 1) = sID
                End If
            Next
        Next

        For i = 1 To TeamList.Count()
            ' The logo lookup indexes TeamList by team ID rather than by list position, so it
            ' relies on the two matching.
            ss.Append("<div Class='item' data-value='" & iTeamID(i) & "'><image src='disk://graphics/logos/" & TeamList.Item(iTeamID(i)).GetLogoPath() & "'>" & sTeams(i) & "</div>")
        Next
        Return ss.ToString()
    End Function

    ''' <summary>
    ''' Reads iTeam from the page object and renders the team's header label and its played games in
    ''' four NET groups; all output goes through html calls, and the return value is Nothing.
    ''' </summary>
    Function loadTeamSheet(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim ss As New System.Text.StringBuilder()
        Dim iTeam As Integer
        Dim sLine As String
        Dim i, j, iTeam1, iTeam2, iType As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim iRank, iRankType As Integer
        Dim sHA As String

        Dim iStart As Integer = 1
        Dim iEnd As Integer = 120
        Dim bOK As Boolean

        iTeam = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)

        Dim t As clsTeam = TeamList.Item(iTeam)
        ' The header shows the team's primary colour (an OLE colour converted to HTML), its
        ' overall and conference record, and its NET rank taken from RPIRank.
        Dim sHTML As String = "<div class='ui large label' style='color:white; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(t.PrimeColor)) & "'> " & t.GetSchoolName() & "&nbsp;&nbsp;" & t.Wins & "-" & t.Losses & " (" & t.ConfWins & "-" & t.ConfLosses & ") &nbsp;&nbsp; NET : " & t.RPIRank & "</div>"
        g_webUI.html("#teamrecord", sHTML, False)
        t = Nothing

        ' Each pass builds one grid: a header row plus the games that fit that group. Every played
        ' game is checked in all four passes, and the group limits below cover all ranks, so each
        ' game lands in exactly one grid.
        For iType = 1 To 4
            sHTML = "<div class='ui five column grid'>"

            sHTML &= "<div class='ui column' style='width:10%'>"
            sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>NET</div>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column' style='width:10%'>"
            sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>LOC</div>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column' style='width:35%'>"
            sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>OPPONENT</div>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column' style='width:25%'>"
            sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>RESULT</div>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column' style='width:20%'>"
            sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>DATE</div>"
            sHTML &= "</div>"

            ' Scans schedule days 1 to 120; each ScheduleList entry holds that day's games.
            For i = iStart To iEnd
                For j = 1 To ScheduleList(i).Count()
                    ' And binds tighter than Or, so this means the team is at home with a nonzero
                    ' visitor, or visiting with a nonzero home side.
                    If ScheduleList(i).Item(j).Home = iTeam And ScheduleList(i).Item(j).Visitor > 0 Or ScheduleList(i).Item(j).Visitor = iTeam And ScheduleList(i).Item(j).Home > 0 Then
                        ' Only games with a nonzero home score count as played, so unplayed 0-0
                        ' entries are left out.
                        If ScheduleList(i).Item(j).HomeScore > 0 Then
                            sLine = ""
                            ' Tournament games are shown as neutral-site; N_H or N_A records which
                            ' slot the team held, so the opponent and scores are read from the
                            ' other slot.
                            If ScheduleList(i).Item(j).Tournament Then
                                If ScheduleList(i).Item(j).Home = iTeam Then
                                    sHA = "N_H"
                                    s1 = "<a class='ui grey tiny label'>N</a>"
                                    s2 = "<a class='ui tiny label'>" & TeamList.Item(ScheduleList(i).Item(j).Visitor).GetSchoolName() & "</a>"
                                    ' A tie falls to the else branch and shows as a loss; in every
                                    ' branch the larger score is listed first.
                                    If ScheduleList(i).Item(j).HomeScore > ScheduleList(i).Item(j).VisitorScore Then
                                        sLine = "<a class='ui green tiny label'>W " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore & "</a>"
                                    Else
                                        sLine = "<a class='ui red tiny label'>L " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore & "</a>"
                                    End If
                                Else
                                    sHA = "N_A"
                                    s1 = "<a class='ui grey tiny label'>N</a>"
                                    s2 = "<a class='ui tiny label'>" & TeamList.Item(ScheduleList(i).Item(j).Home).GetSchoolName() & "</a>"
                                    If ScheduleList(i).Item(j).VisitorScore > ScheduleList(i).Item(j).HomeScore Then
                                        sLine = "<a class='ui green tiny label'>W " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore & "</a>"
                                    Else
                                        sLine = "<a class='ui red tiny label'>L " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore & "</a>"
                                    End If
                                End If
                            Else
                                If ScheduleList(i).Item(j).Home = iTeam Then
                                    sHA = "H"
                                    s1 = "<a class='ui olive tiny label'>H</a>"
                                    ' An opponent from another conference gets a teal label;
                                    ' tournament games above skip this check.
                                    If TeamList.Item(iTeam).ConferenceID = TeamList.Item(ScheduleList(i).Item(j).Visitor).ConferenceID Then
                                        s2 = "<a class='ui tiny label'>" & TeamList.Item(ScheduleList(i).Item(j).Visitor).GetSchoolName() & "</a>"
                                    Else
                                        s2 = "<a class='ui small teal label'>" & TeamList.Item(ScheduleList(i).Item(j).Visitor).GetSchoolName() & "</a>"
                                    End If

                                    If ScheduleList(i).Item(j).HomeScore > ScheduleList(i).Item(j).VisitorScore Then
                                        sLine = "<a class='ui green tiny label'>W " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore & "</a>"
                                    Else
                                        sLine = "<a class='ui red tiny label'>L " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore & "</a>"
                                    End If
                                Else
                                    sHA = "A"
                                    s1 = "<a class='ui orange tiny label'>A</a>"
                                    If TeamList.Item(iTeam).ConferenceID = TeamList.Item(ScheduleList(i).Item(j).Home).ConferenceID Then
                                        s2 = "<a class='ui tiny label'>" & TeamList.Item(ScheduleList(i).Item(j).Home).GetSchoolName() & "</a>"
                                    Else
                                        s2 = "<a class='ui teal tiny label'>" & TeamList.Item(ScheduleList(i).Item(j).Home).GetSchoolName() & "</a>"
                                    End If
                                    If ScheduleList(i).Item(j).VisitorScore > ScheduleList(i).Item(j).HomeScore Then
                                        sLine = "<a class='ui green tiny label'>W " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore & "</a>"
                                    Else
                                        sLine = "<a class='ui red tiny label'>L " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore & "</a>"
                                    End If
                                End If
                            End If
                            ' Group limits on the opponent's RPIRank depend on location. Group 1
                            ' is up to 30 at home, 75 away and 50 neutral; group 2 is up to 75,
                            ' 135 and 100; group 3 is up to 160, 240 and 200; group 4 is
                            ' everything above. Example: a road game against rank 80 falls in
                            ' group 2, and the same opponent at home falls in group 3.
                            bOK = False
                            If iType = 1 Then
                                If sHA = "H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 30 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 75 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                ElseIf sHA = "N_H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 50 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "N_A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 50 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                End If
                            ElseIf iType = 2 Then
                                If sHA = "H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 30 And TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 75 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 75 And TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 135 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                ElseIf sHA = "N_H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 50 And TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 100 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "N_A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 50 And TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 100 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                End If
                            ElseIf iType = 3 Then
                                If sHA = "H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 75 And TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 160 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 135 And TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 240 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                ElseIf sHA = "N_H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 100 And TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank <= 200 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "N_A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 100 And TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank <= 200 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                End If
                            ElseIf iType = 4 Then
                                If sHA = "H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 160 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 240 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                ElseIf sHA = "N_H" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank > 200 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Visitor).RPIRank
                                    End If
                                ElseIf sHA = "N_A" Then
                                    If TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank > 200 Then
                                        bOK = True
                                        iRank = TeamList.Item(ScheduleList(i).Item(j).Home).RPIRank
                                    End If
                                End If
                            End If

                            If bOK Then
                                sHTML &= "<div class='ui column' style='width:10%'>"
                                sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>" & iRank & "</div>"
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:10%'>"
                                sHTML &= s1
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:35%'>"
                                sHTML &= s2
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:25%'>"
                                sHTML &= sLine
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:20%'>"
                                ' A ScheduleList day index plus 196 gives the GameDate value that
                                ' ConvertShortDate formats; CalculateBubble uses the same offset
                                ' in reverse.
                                sHTML &= "<div class='ui tiny label' style='color:white; background-color:transparent'>" & ConvertShortDate(ScheduleList(i).Item(j).GameDate + 196) & "</div>"

                                sHTML &= "</div>"
                            End If
                        End If
                    End If
                Next
            Next
            sHTML &= "</div>"

            ' Writes through the global g_webUI rather than the webui argument, as the header
            ' write above does.
            g_webUI.html("#netquadgrid" & iType, sHTML, False)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Renders iMainTeams into #bubblein and part of iSecondTeams into #bubbleout as ordered lists,
    ''' so the numbering follows the score order that CalculateBubble left in the arrays.
    ''' </summary>
    Private Sub ShowBubble()
        Dim sHTML As String
        Dim iTeam As Integer
        Dim Team As clsTeam, sLink, sName As String
        Dim i As Integer

        ' Repeats OnLoadEnd's date window; outside it both lists are emptied and the arrays are
        ' not read.
        If League.GameDate < 277 Or League.GameDate > 315 Then
            sHTML = ""
            g_webUI.html("#bubblein", sHTML, False)
            g_webUI.html("#bubbleout", sHTML, False)
            Exit Sub
        End If

        ' Clears the warning element whenever the lists are drawn.
        g_webUI.html("#bubblewarning", "", False)
        sHTML = ""


        sHTML = "<div class='ui ordered inverted list'>"
        For i = 1 To 68

            Team = TeamList.Item(iMainTeams(i))
            ' A team with a positive Rank gets a superscript badge before its name; every link
            ' carries the team ID in a teamID attribute with the team-link class.
            If Team.Rank > 0 Then
                sLink = "<sup><a class='ui blue circular mini label'>#" & Team.Rank & "</a></sup> <a teamID = " & Team.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & Team.GetSchoolName & " " & Team.GetMascotName & "</a>"
            Else
                sLink = "<a teamID = " & Team.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & Team.GetSchoolName & " " & Team.GetMascotName & "</a>"
            End If

            ' An automatic qualifier gets a green NET label, and every other team gets grey.
            If iMainTeams(i) = iAuto(TeamList.Item(iMainTeams(i)).ConferenceID) Then
                sHTML &= "<div class='item' style='color:#999999'>&nbsp;&nbsp;<img src='disk://graphics/logos/" & Team.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;" & sLink & " (" & Team.Wins & "-" & Team.Losses & ", " & Team.ConfWins & "-" & Team.ConfLosses & ")&nbsp;<a class='ui green tiny label'>NET : " & Team.RPIRank & "</a></div>"
            Else
                sHTML &= "<div class='item' style='color:#999999'>&nbsp;&nbsp;<img src='disk://graphics/logos/" & Team.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;" & sLink & " (" & Team.Wins & "-" & Team.Losses & ", " & Team.ConfWins & "-" & Team.ConfLosses & ")&nbsp;<a class='ui grey tiny label'>NET : " & Team.RPIRank & "</a></div>"
            End If
            Team = Nothing
        Next
        sHTML &= "</div>"
        g_webUI.html("#bubblein", sHTML, False)
        sHTML = ""

        sHTML = "<div class='ui ordered inverted list'>"
        ' Only 25 of the up to 32 left-out teams are shown.
        For i = 1 To 25

            Team = TeamList.Item(iSecondTeams(i))
            If Team.Rank > 0 Then
                sLink = "<sup><a class='ui blue circular mini label'>#" & Team.Rank & "</a></sup> <a teamID = " & Team.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & Team.GetSchoolName & " " & Team.GetMascotName & "</a>"
            Else
                sLink = "<a teamID = " & Team.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & Team.GetSchoolName & " " & Team.GetMascotName & "</a>"
            End If

            sHTML &= "<div class='item' style='color:#999999'>&nbsp;&nbsp;<img src='disk://graphics/logos/" & Team.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;" & sLink & " (" & Team.Wins & "-" & Team.Losses & ", " & Team.ConfWins & "-" & Team.ConfLosses & ")&nbsp;<a class='ui grey tiny label'>NET : " & Team.RPIRank & "</a></div>"
            Team = Nothing
        Next
        sHTML &= "</div>"
        g_webUI.html("#bubbleout", sHTML, False)

    End Sub

    ''' <summary>
    ''' Fills iAuto, iMainTeams and iSecondTeams from the current standings. The steps must run in
    ''' order: automatic qualifiers are marked in bUsed first; then every team is scored and sorted;
    ''' then at-large places go to unmarked teams in score order until 68 are marked.
    ''' </summary>
    Private Sub CalculateBubble()
        Dim i, j, k, m, z, a, b, s, e As Integer
        Dim iTeams(18) As Integer
        Dim iRecord(18) As Integer
        Dim iWinPoints(18) As Integer
        Dim iSort, t1, t2, t3, iRank As Integer
        Dim iValue(363), iTemp(363), iCount As Integer
        Dim iTemp2 As Integer
        Dim bUsed(363) As Boolean
        Dim bOK As Boolean

        ' The class arrays persist between loads, so they are cleared first; bUsed is indexed by
        ' team ID.
        For i = 1 To 68
            iMainTeams(i) = 0
        Next
        For i = 1 To 32
            iSecondTeams(i) = 0
            iAuto(i) = 0
        Next

        For i = 1 To TeamList.Count
            bUsed(i) = False
        Next

        iCount = 0
        ' iCount tracks how many teams are marked as in the field.
        For i = 1 To ConferenceList.Count
            bOK = False
            e = 0
            ' For a conference with a tournament, e becomes the last day from 109 to 120 that
            ' holds a game with TournamentNumber equal to ConferenceID + 19.
            If ConferenceList.Item(i).ConfTourn Then
                For j = 109 To 120
                    For k = 1 To ScheduleList(j).Count
                        If ScheduleList(j).Item(k).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then
                            e = j
                        End If
                    Next
                Next
                ' The tournament result counts only once the league date has passed day e
                ' (GameDate - 196 > e); otherwise the conference falls through to the standings
                ' rule below.
                If e > 0 And League.GameDate - 196 > e Then
                    bOK = True
                    ' Each matching game on day e marks its winner and adds one to iCount, with a
                    ' tie going to the visitor; the last winner found is the one kept in iAuto.
                    For k = 1 To ScheduleList(e).Count
                        If ScheduleList(e).Item(k).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then
                            If ScheduleList(e).Item(k).HomeScore > ScheduleList(e).Item(k).VisitorScore Then
                                bUsed(ScheduleList(e).Item(k).Home) = True
                                iAuto(i) = ScheduleList(e).Item(k).Home
                            Else
                                bUsed(ScheduleList(e).Item(k).Visitor) = True
                                iAuto(i) = ScheduleList(e).Item(k).Visitor
                            End If
                            iCount += 1
                        End If
                    Next
                Else
                    bOK = False
                End If
            End If
            ' A conference without a finished tournament, including one with no tournament, takes
            ' its regular-season leader; the one abbreviated Ind gets no automatic place.
            If Not bOK And ConferenceList.Item(i).GetConfAbbrev <> "Ind" Then
                For j = 1 To 18
                    iTeams(j) = 0
                    iRecord(j) = 0
                Next

                'get all teams in conference
                For j = 1 To ConferenceList.Item(i).NumTeams
                    ' Holds at most 18 teams per conference; the sort key is conference wins only,
                    ' and losses are not used.
                    iTeams(j) = ConferenceList.Item(i).GetTeams(j)
                    iRecord(j) = TeamList.Item(iTeams(j)).ConfWins
                Next

                'sort the conference teams by record
                For k = 1 To ConferenceList.Item(i).NumTeams
                    ' Descending bubble sort on conference wins, swapping team IDs alongside.
                    For j = 1 To ConferenceList.Item(i).NumTeams - 1
                        If iRecord(j) < iRecord(j + 1) Then
                            t1 = iRecord(j)
                            iRecord(j) = iRecord(j + 1)
                            iRecord(j + 1) = t1
                            t2 = iTeams(j)
                            iTeams(j) = iTeams(j + 1)
                            iTeams(j + 1) = t2
                        End If
                    Next
                Next

                'break ties 
                For j = 1 To ConferenceList.Item(i).NumTeams - 1
                    ' iSort counts the teams tied with position j, including j itself; because the
                    ' list is sorted, they form one contiguous run.
                    If iRecord(j) = iRecord(j + 1) Then
                        iSort = 1
                        For k = j + 1 To ConferenceList.Item(i).NumTeams
                            If iRecord(j) = iRecord(k) Then iSort += 1
                        Next

                        For k = 1 To 18
                            iWinPoints(k) = 0
                        Next
                        'figure out winning points
                        For k = 1 To iSort
                            ' Each tied team is credited with the points it scored over days 43 to
                            ' 112 in games against the other tied teams, whatever the result.
                            ' Example: A and B tied at 12 wins, with A scoring 150 across their
                            ' meetings and B scoring 140, puts A first.
                            For m = 43 To 112
                                For s = 1 To ScheduleList(m).Count
                                    If ScheduleList(m).Item(s).Home = iTeams(j + k - 1) Then 'bubble team at home
                                        For z = 1 To iSort
                                            If z <> k Then
                                                If ScheduleList(m).Item(s).Visitor = iTeams(j + z - 1) Then
                                                    iWinPoints(j + k - 1) += ScheduleList(m).Item(s).HomeScore
                                                End If
                                            End If
                                        Next
                                    ElseIf ScheduleList(m).Item(s).Visitor = iTeams(j + k - 1) Then 'bubble team on road
                                        For z = 1 To iSort
                                            If z <> k Then
                                                If ScheduleList(m).Item(s).Home = iTeams(j + z - 1) Then
                                                    iWinPoints(j + k - 1) += ScheduleList(m).Item(s).VisitorScore
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            Next
                        Next
                        'bubble sort
                        For k = j To j + iSort - 1
                            ' Orders the tied run by points from most to fewest, moving the team
                            ' ID and record with each swap.
                            For m = j To k
                                If iWinPoints(k) > iWinPoints(m) Then
                                    t1 = iWinPoints(k)
                                    iWinPoints(k) = iWinPoints(m)
                                    iWinPoints(m) = t1
                                    t2 = iTeams(k)
                                    iTeams(k) = iTeams(m)
                                    iTeams(m) = t2
                                    t3 = iRecord(k)
                                    iRecord(k) = iRecord(m)
                                    iRecord(m) = t3
                                End If
                            Next
                        Next

                        ' Moves the loop counter past the tied run, so the next check starts at
                        ' the first team after it.
                        j = j + iSort - 1
                    End If
                Next
                ' Only the top team after sorting and tie-breaking is used, so tie-breaks further
                ' down change nothing here.
                bUsed(iTeams(1)) = True
                iAuto(i) = iTeams(1)
                iCount += 1
            End If
        Next

        'get teams not used & sort
        For i = 1 To TeamList.Count
            iValue(i) = 0
            iTemp(i) = 0
        Next

        ' iValue holds team IDs and iTemp holds the score at the same position; the two are sorted
        ' together below.
        For i = 1 To TeamList.Count
            iValue(i) = TeamList.Item(i).TeamID
            ' NET part: (363 - RPIRank) / 3.25, floored, so rank 1 gives 111 and rank 100 gives
            ' 80.
            iTemp(i) = Int((363 - TeamList.Item(i).RPIRank) / 3.25)
            ' Adds conference Prestige scaled to 20 per 100: prestige 80 gives 16.
            iTemp(i) = iTemp(i) + Int(ConferenceList.Item(TeamList.Item(i).ConferenceID).Prestige / 100 * 20)
            ' A ranked team gets 51 - Rank, so rank 1 adds 50 and rank 25 adds 26.
            If TeamList.Item(i).Rank > 0 Then iTemp(i) += 51 - TeamList.Item(i).Rank
            ' WinPct is on a thousand scale: 750 adds Int(52.5) = 52. Example so far: RPIRank 20,
            ' prestige 80, Rank 15 and WinPct 800 give 105 + 16 + 36 + 56 = 213.
            iTemp(i) = iTemp(i) + Int(70 * (TeamList.Item(i).WinPct / 1000))

            ' A losing conference record scales the score down, floored: one game under keeps 95%,
            ' two games under keeps 90%, and more keeps 75%.
            If TeamList.Item(i).ConfWins < TeamList.Item(i).ConfLosses Then
                If TeamList.Item(i).ConfLosses - TeamList.Item(i).ConfWins = 1 Then
                    iTemp(i) = Int(iTemp(i) * 0.95)
                ElseIf TeamList.Item(i).ConfLosses - TeamList.Item(i).ConfWins = 2 Then
                    iTemp(i) = Int(iTemp(i) * 0.9)
                Else
                    iTemp(i) = Int(iTemp(i) * 0.75)
                End If
            End If
            ' Quality-win bonus over days 1 to GameDate - 196. Home wins over RPIRank 1 to 25 add
            ' 2 and over 26 to 50 add 1; road wins add 5, 3 and 1 for the top 25, 50 and 100.
            ' Neutral games count by slot, and unplayed 0-0 games never pass the score checks.
            For j = 1 To League.GameDate - 196
                For k = 1 To ScheduleList(j).Count
                    If ScheduleList(j).Item(k).Home = TeamList.Item(i).TeamID Then
                        If TeamList.Item(ScheduleList(j).Item(k).Visitor).RPIRank <= 25 Then
                            If ScheduleList(j).Item(k).HomeScore > ScheduleList(j).Item(k).VisitorScore Then
                                iTemp(i) += 2
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(k).Visitor).RPIRank <= 50 Then
                            If ScheduleList(j).Item(k).HomeScore > ScheduleList(j).Item(k).VisitorScore Then
                                iTemp(i) += 1
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(k).Visitor).RPIRank <= 100 Then
                            If ScheduleList(j).Item(k).HomeScore > ScheduleList(j).Item(k).VisitorScore Then
                                iTemp(i) += 0
                            End If
                        End If
                    ElseIf ScheduleList(j).Item(k).Visitor = TeamList.Item(i).TeamID Then
                        If TeamList.Item(ScheduleList(j).Item(k).Home).RPIRank <= 25 Then
                            If ScheduleList(j).Item(k).VisitorScore > ScheduleList(j).Item(k).HomeScore Then
                                iTemp(i) += 5
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(k).Home).RPIRank <= 50 Then
                            If ScheduleList(j).Item(k).VisitorScore > ScheduleList(j).Item(k).HomeScore Then
                                iTemp(i) += 3
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(k).Home).RPIRank <= 100 Then
                            If ScheduleList(j).Item(k).VisitorScore > ScheduleList(j).Item(k).HomeScore Then
                                iTemp(i) += 1
                            End If
                        End If
                    End If
                Next
            Next

            ' A team with WinPct under 500 keeps 15% of its score; a team with NoTournYearsLeft
            ' above zero or negative HistoricalPrestige is set to -1000, which sorts it after
            ' ordinary scores.
            If TeamList.Item(i).WinPct < 500 Then iTemp(i) = Int(iTemp(i) * 0.15)
            If TeamList.Item(i).NoTournYearsLeft > 0 Or TeamList.Item(i).HistoricalPrestige < 0 Then iTemp(i) = -1000
        Next

        ' Descending bubble sort on score with Count passes, keeping iValue paired with iTemp.
        For i = 1 To TeamList.Count
            For j = 1 To TeamList.Count() - 1
                If iTemp(j) < iTemp(j + 1) Then
                    iTemp2 = iTemp(j)
                    iTemp(j) = iTemp(j + 1)
                    iTemp(j + 1) = iTemp2
                    t1 = iValue(j)
                    iValue(j) = iValue(j + 1)
                    iValue(j + 1) = t1
                End If
            Next
        Next

        ' Walks the sorted list and gives at-large places to unmarked teams until iCount reaches
        ' 68; setting i to Count ends the loop early.
        For i = 1 To TeamList.Count
            If iCount < 68 Then
                If Not bUsed(iValue(i)) Then
                    iCount += 1
                    bUsed(iValue(i)) = True
                End If
            Else
                i = TeamList.Count
            End If
        Next

        ' Copies every marked team into iMainTeams in score order, so automatic and at-large teams
        ' are interleaved by score rather than grouped.
        iCount = 0
        For i = 1 To TeamList.Count()
            If bUsed(iValue(i)) Then
                iCount += 1
                iMainTeams(iCount) = iValue(i)
            End If
        Next

        ' The first 32 unmarked teams in score order become the left-out list.
        iCount = 0
        For i = 1 To TeamList.Count()
            If Not bUsed(iValue(i)) And iCount < 32 Then
                iCount += 1
                iSecondTeams(iCount) = iValue(i)
            End If
        Next

    End Sub

End Class
