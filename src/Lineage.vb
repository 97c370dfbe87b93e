' Builds the coaching tree page. On load, the coach and team dropdowns are filled with
' alphabetised item lists. loadLineage takes a chosen coach or team and returns table markup for
' the related coaches. It gathers them into three parallel module arrays, filled from index 1.
' Current coaches come from team staff slots and others from CoachHistory rows. The table then
' shows stats from CoachList for current coaches or from RetiredCoaches for the rest.
Imports System.Collections.Generic
Imports ElectricUI
Imports System.Text
Imports Microsoft.VisualBasic
Imports System


Public Class lineage
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' iCoachList holds each gathered coach's UniqueCID, the key that duplicates are checked on.
    ''' iCoachIDs holds the CoachList index for coaches still present. bRetired marks entries that
    ''' exist only in history. A zero in iCoachList marks an unused slot.
    ''' </summary>
    Dim iCoachList(1000) As Integer
    Dim iCoachIDs(1000) As Integer
    Dim bRetired(1000) As Boolean

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Lineage"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeagueName As String
        Dim sTodaysDate As String

        sLeagueName = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" + League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" + League.GetLeagueLogoPath + "> " + sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sTodaysDate = GetToday()
        webui.setRightWindowRegion(sTodaysDate)

        ' The data-value attributes in these lists carry a CoachList index for coaches and a
        ' TeamID for teams.
        webui.html("#ddselectbycoach", getCoaches(), False)
        webui.html("#ddselectbyteam", getTeams(), False)

        ShowLeagueBanner(1000, "Coaching Trees")

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Private Function getCoaches()
        Dim sOptionList As New StringBuilder
        Dim i As Integer
        Dim j As Integer
        Dim iCounter As Integer
        Dim sTempName As String
        Dim sTempSchool As String
        Dim iTeamN As Integer

        ' The work arrays are used from index 1 to 363, so they hold at most 363 head coaches.
        Dim WorkArrayN(363) As String
        Dim WorkArray2N(363) As String
        Dim iWorkArrayT(363) As Integer

        iCounter = 0
        For i = 1 To TeamList.Count
            ' Only staff slot 1 of each team is listed and empty slots (ID 0) are skipped, so
            ' iCounter counts filled slots rather than teams.
            If TeamList(i).GetCoachID(1) > 0 Then
                iCounter += 1
                ' The sort key is the lowercased last name followed by the first name, so last
                ' name Lee with first name Amy gives leeamy, which sorts before leebob.
                WorkArrayN(iCounter) = LCase(CoachList(TeamList(i).GetCoachID(1)).GetLastName & CoachList(TeamList(i).GetCoachID(1)).GetFirstName)
                WorkArray2N(iCounter) = CoachList(TeamList(i).GetCoachID(1)).GetFirstName & " " & CoachList(TeamList(i).GetCoachID(1)).GetLastName & " (" & TeamList(i).GetSchoolName & ")"
                iWorkArrayT(iCounter) = TeamList(i).GetCoachID(1)
            End If
        Next i

        ' This is a bubble sort of iCounter passes over adjacent pairs. It swaps the key, the
        ' label and the coach ID together so the three arrays stay aligned.
        For i = 1 To iCounter
            For j = 1 To iCounter - 1
                If WorkArrayN(j) > WorkArrayN(j + 1) Then
                    sTempName = WorkArrayN(j)
                    WorkArrayN(j) = WorkArrayN(j + 1)
                    WorkArrayN(j + 1) = sTempName
                    sTempName = WorkArray2N(j)
                    WorkArray2N(j) = WorkArray2N(j + 1)
                    WorkArray2N(j + 1) = sTempName
                    iTeamN = iWorkArrayT(j)
                    iWorkArrayT(j) = iWorkArrayT(j + 1)
                    iWorkArrayT(j + 1) = iTeamN
                End If
            Next j
        Next i

        For i = 1 To iCounter
            sOptionList.Append("<div Class='item' data-value='" & iWorkArrayT(i) & "'>" & WorkArray2N(i) & "</div>")
        Next

        Return sOptionList.ToString
    End Function

    Private Function getTeams()
        Dim sOptionList As New StringBuilder
        Dim WorkArray(363) As String
        Dim WorkArray2(363) As Integer

        Dim TempStr As String

        For i As Integer = 1 To TeamList.Count
            WorkArray(i) = TeamList(i).GetSchoolName & " " & TeamList(i).GetMascotName
            WorkArray2(i) = TeamList(i).TeamID
        Next

        For i As Integer = 1 To TeamList.Count
            For j As Integer = 1 To TeamList.Count - 1
                If WorkArray(j) > WorkArray(j + 1) Then
                    TempStr = WorkArray(j)
                    WorkArray(j) = WorkArray(j + 1)
                    WorkArray(j + 1) = TempStr
                    TempStr = WorkArray2(j)
                    WorkArray2(j) = WorkArray2(j + 1)
                    WorkArray2(j + 1) = TempStr
                End If
            Next
        Next

        For i As Integer = 1 To TeamList.Count
            ' The logo is looked up with TeamList(WorkArray2(i)), which relies on each team's
            ' TeamID also being its TeamList index.
            sOptionList.Append("<div Class='item' data-value='" & WorkArray2(i) & "'>" & "<image src='disk://graphics/logos/" & TeamList(WorkArray2(i)).GetLogoPath & "'>" & WorkArray(i) & "</div>")
        Next
        Return sOptionList.ToString
    End Function

    Public Function loadLineage(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sOptionList As New StringBuilder
        Dim i, j As Integer
        Dim sType As String
        Dim iCounter As Integer
        Dim iYear As Integer
        Dim iTeam As Integer
        Dim bFound As Boolean
        Dim sTeam As String
        Dim sCpos As String
        Dim res1 As New List(Of Dictionary(Of String, Object))
        Dim res2 As New List(Of Dictionary(Of String, Object))

        ' j is a TeamID used in team mode, and i is a CoachList index used in coach mode. sType
        ' decides which of the two is read.
        j = CType(HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing), Integer)
        i = CType(HelperLib.getValueFromJSDataObject(jsonObj, "iCoach", Nothing), Integer)
        sType = CType(HelperLib.getValueFromJSDataObject(jsonObj, "sType", Nothing), String)

        iCounter = 0
        ' The module arrays are cleared on every call so that entries from an earlier lineage do
        ' not carry into this one.
        For iTemp As Integer = 1 To 1000
            iCoachList(iTemp) = 0
            iCoachIDs(iTemp) = 0
            bRetired(iTemp) = False
        Next

        If sType = "C" Then
            ' Coach mode begins with the filled assistant slots (2 to 4) on the chosen coach's
            ' current team.
            For iTemp As Integer = 2 To 4
                If TeamList(CoachList(i).TeamID).GetCoachID(iTemp) > 0 Then
                    iCounter += 1
                    iCoachList(iCounter) = CoachList(TeamList(CoachList(i).TeamID).GetCoachID(iTemp)).UniqueCID
                    iCoachIDs(iCounter) = CoachList(TeamList(CoachList(i).TeamID).GetCoachID(iTemp)).CoachID
                    bRetired(iCounter) = False
                End If
            Next
            res1 = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory Where CoachID = " & CoachList(i).UniqueCID)
            For Each row In res1
                iYear = row("Season")
                iTeam = row("TeamID")
                sTeam = row("Team")
                ' Only history rows whose Team text ends in HC) are followed. For each one, every
                ' coach recorded on that team in that season is gathered, except the chosen
                ' coach's own rows.
                If sTeam.Substring(sTeam.Length - 3) = "HC)" Then
                    res2 = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory Where TeamID = " & iTeam & " AND Season = " & iYear)
                    For Each row2 In res2
                        If row2("CoachID") <> CoachList(i).UniqueCID Then
                            bFound = False
                            ' This is a linear duplicate check on UniqueCID. Setting iTemp to
                            ' iCounter ends the loop after the current pass.
                            For iTemp As Integer = 1 To iCounter
                                If iCoachList(iTemp) = row2("CoachID") Then
                                    bFound = True
                                    iTemp = iCounter
                                End If
                            Next
                            If bFound = False Then
                                ' A new entry starts as retired, with its UniqueCID in iCoachIDs.
                                ' If CoachList holds a coach with that UniqueCID, that coach's
                                ' CoachID replaces it and the retired flag is cleared.
                                iCounter += 1
                                iCoachList(iCounter) = row2("CoachID")
                                iCoachIDs(iCounter) = row2("CoachID")
                                bRetired(iCounter) = True
                                For iTemp As Integer = 1 To CoachList.Count
                                    If CoachList(iTemp).UniqueCID = iCoachList(iCounter) Then
                                        iCoachIDs(iCounter) = CoachList(iTemp).CoachID
                                        bRetired(iCounter) = False
                                        iTemp = CoachList.Count
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next

        Else
            ' Team mode lists all four filled staff slots of the team and then every coach in its
            ' history not already listed. For example, staff in slots 1 and 3 give an iCounter of
            ' 2 before any history rows are added.
            For iTemp As Integer = 1 To 4
                If TeamList(j).GetCoachID(iTemp) > 0 Then
                    iCounter += 1
                    iCoachList(iCounter) = CoachList(TeamList(j).GetCoachID(iTemp)).UniqueCID
                    iCoachIDs(iCounter) = CoachList(TeamList(j).GetCoachID(iTemp)).CoachID
                    bRetired(iCounter) = False
                End If
            Next
            res1 = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory Where TeamID = " & j)
            For Each row In res1
                bFound = False
                For iTemp As Integer = 1 To iCounter
                    If iCoachList(iTemp) = row("CoachID") Then
                        bFound = True
                        iTemp = iCounter
                    End If
                Next
                If bFound = False Then
                    iCounter += 1
                    iCoachList(iCounter) = row("CoachID")
                    iCoachIDs(iCounter) = row("CoachID")
                    bRetired(iCounter) = True
                    For iTemp As Integer = 1 To CoachList.Count
                        If CoachList(iTemp).UniqueCID = iCoachList(iCounter) Then
                            iCoachIDs(iCounter) = CoachList(iTemp).CoachID
                            bRetired(iCounter) = False
                            iTemp = CoachList.Count
                        End If
                    Next

                End If
            Next

        End If

        sOptionList.Append("<thead><tr><th>COACH</th><th>WINS</th><th>LOSSES</th><th>NATL TITLES</th><th>CONF TITLES</th><th>CURRENT TEAM</th><th>CURRENT JOB</th></tr></thead>")
        sOptionList.Append("<tbody>")
        ' Rows are written only when more than one coach was gathered. With a single entry, only
        ' the header and an empty body are returned.
        If iCounter > 1 Then
            ' The whole 1000-slot array is scanned, and the zero slots after iCounter are skipped.
            For i = 1 To 1000
                If iCoachList(i) > 0 Then
                    If bRetired(i) = False Then
                        Dim oCoach As clsCoach

                        oCoach = CoachList(iCoachIDs(i))
                        ' A coach with TeamID 0 has no team. Otherwise the job title comes from
                        ' the staff slot whose ID matches the coach.
                        If oCoach.TeamID > 0 Then
                            sTeam = TeamList(oCoach.TeamID).GetSchoolName & " " & TeamList(oCoach.TeamID).GetMascotName
                            If TeamList(oCoach.TeamID).GetCoachID(1) = oCoach.CoachID Then
                                sCpos = "Head Coach"
                            ElseIf TeamList(oCoach.TeamID).GetCoachID(2) = oCoach.CoachID Then
                                sCpos = "1st Assistant"
                            ElseIf TeamList(oCoach.TeamID).GetCoachID(3) = oCoach.CoachID Then
                                sCpos = "2nd Assistant"
                            ElseIf TeamList(oCoach.TeamID).GetCoachID(4) = oCoach.CoachID Then
                                sCpos = "3rd Assistant"
                            End If
                        Else
                            sTeam = "None"
                            sCpos = "None"
                        End If

                        ' The data-sort attribute makes the name column sort by last name, and the
                        ' link carries the CoachList ID.
                        sOptionList.Append("<tr><td data-sort=""" & oCoach.GetLastName & """><a coachID=" & oCoach.CoachID & " class='coach-link'>" & oCoach.GetFirstName & " " & oCoach.GetLastName & "</a></td><td>" & oCoach.CoachWins & "</td><td>" & oCoach.CoachLosses & "</td><td>" & oCoach.Championships & "</td><td>" & oCoach.ConfChamps & "</td><td>" & sTeam & "</td><td>" & sCpos & "</td></tr>")
                        oCoach = Nothing
                    Else
                        ' Retired coaches are read from RetiredCoaches by UniqueCID, using only
                        ' the first returned row. Their team column shows *Retired and their job
                        ' column is left blank.
                        res1 = g_gameDB.loadDataListSQL("SELECT * FROM RetiredCoaches Where CoachID = " & iCoachList(i))
                        sOptionList.Append("<tr><td data-sort=""" & res1(0)("LastName") & """><a retiredcoachID=" & iCoachList(i) & " class='retiredcoach-link'>" &
                                                                res1(0)("FirstName") & " " & res1(0)("LastName") & "</a></td><td>" & res1(0)("Wins") & "</td><td>" & res1(0)("Losses") & "</td><td>" _
                                                                & res1(0)("MainChamps") & "</td><td>" & res1(0)("ConfChamps") & "</td><td>" & "*Retired" & "</td><td>" & "" & "</td></tr>")
                    End If
                End If
            Next
        End If
        sOptionList.Append("</tbody>")
        Return sOptionList.ToString
    End Function

End Class
