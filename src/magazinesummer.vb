' Serves the summer camp preview page. OnLoadEnd sets the header regions and banner. loadShowCamp,
' called with a camp number, redraws the three camp selector tiles with the chosen one highlighted
' and returns the head and body markup of a table listing that camp's recruits from CampPrev.
' While building rows it writes each RecruitID into the shared CardOrder array in row order,
' starting at 1. loadUpdateMagCardOrder lets the page overwrite a single CardOrder position
' afterwards.
Imports System.Text

Imports EVVITO.ModGlobals

Public Class magazinesummer
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Magazine_Summer"
        ' Turned on at every load of this page, which fills CardOrder with its recruit rows.
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim lg As String
        Dim sSQL As String
        lg = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & ">" & " " & lg)
        Else
            webui.setCenterWindowRegion(lg)
        End If

        sSQL = GetToday()
        webui.setRightWindowRegion(sSQL)

        Call ModGlobals.ShowLeagueBanner(0, "Summer Camp Preview")

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL

        Return "app://backgrounds/bg.png"
    End Function

    Public Function loadShowCamp(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sb As New StringBuilder
        Dim i As Integer
        Dim q As New List(Of Dictionary(Of String, Object))
        Dim iCamp As Integer
        Dim sBuf As String
        Dim strRecruitName As String
        Dim isold As Boolean
        Dim iRegion As Integer
        Dim strInterest As String
        Dim strRecruited As String

        ' The camp number picks both the highlighted tile (1 to 3) and the CampID used in the
        ' query.
        iCamp = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iCamp", Nothing)
        Dim iCount As Integer = 0

        ' Emptied before refilling so entries from a previously shown camp do not remain past the
        ' new row count.
        ClearCardOrder()
        '=============================
        '== Generate camp selector
        For i = 1 To 3
            ' The selected tile gets the lighter #555555 background and the other two get #1F2125.
            ' Each image carries the id btncamp1 to btncamp3 to match its tile.
            If i = iCamp Then
                sBuf = "<div class='ui column' style='width:230px; height:150px; border-radius: 10px; margin:-14px; background-color: #555555'>"
            Else
                sBuf = "<div class='ui column' style='width:230px; height:150px; border-radius: 10px; margin:-14px; background-color: #1F2125'>"
            End If

            If i = 1 Then
                sBuf = sBuf & "<img style='margin-top: 5px; margin-left: 45px; width: 140px; height: 140px' src='exe://leaguemedia/indycamp.png' id='btncamp1'>"
            ElseIf i = 2 Then
                sBuf = sBuf & "<img style='margin-top: 5px; margin-left: 45px; width: 140px; height: 140px' src='exe://leaguemedia/ecjcamp.png' id='btncamp2'>"
            ElseIf i = 3 Then
                sBuf = sBuf & "<img style='margin-top: 5px; margin-left: 45px; width: 140px; height: 140px' src='exe://leaguemedia/georgiacamp.png' id='btncamp3'>"
            End If
            sBuf = sBuf & "</div>"

            If i = 1 Then
                g_webUI.html("#camp1", sBuf & "", False)
            ElseIf i = 2 Then
                g_webUI.html("#camp2", sBuf & "", False)
            ElseIf i = 3 Then
                g_webUI.html("#camp3", sBuf & "", False)
            End If
        Next

        '==========================================

        sb.Append("<thead><tr><th>RID</th><th>Pos</th><th>Player</th>" & _
                                        "<th>From</th>" & _
                                        "<th>HT</th><th>WT</th>" & _
                                        "<th>PPG</th><th>APG</th><th>RPG</th><th>SPG</th><th>BPG</th>" & _
                                        "<th>Interest</th><th>Recruited</th></tr></thead>")
        sb.Append("<tbody>")

        ' The query has no ORDER BY, so rows and CardOrder follow the database's own order.
        q = g_gameDB.loadDataListSQL("SELECT * FROM CampPrev WHERE CampID = " & iCamp)

        For Each d In q


            Dim r As clsRecruit = RecruitList.Item(d("RecID"))

            strRecruitName = r.GetFirstName & " " & r.GetLastName & " "

            ' The interest and recruited icons are worked out only when a team is loaded. With no
            ' team loaded, both columns stay empty.
            If League.TeamLoaded > 0 Then
                isold = False
                iRegion = GetRegionByGroup(r.GetHomeState)

                ' isold becomes True when the loaded team has spent points on the recruit or owns
                ' a report that covers them. For region 3 that means report 3 or report 10, or
                ' else an entry among the 150 players of report list 7 together with report 7 or
                ' 14.
                If r.GetPointsSpent(League.TeamLoaded) > 0 Then
                    isold = True
                Else
                    If TeamList(League.TeamLoaded).GetRecReport(iRegion) Or TeamList(League.TeamLoaded).GetRecReport(iRegion + 7) = True Then
                        isold = True
                    End If

                    ' Checks all 150 entries without stopping early. A single match is enough to
                    ' set isold.
                    For i = 1 To 150
                        If RecruitReportList(7).GetPlayer(i) = d("RecID") And (TeamList(League.TeamLoaded).GetRecReport(7) Or TeamList(League.TeamLoaded).GetRecReport(14)) Then
                            isold = True
                        End If
                    Next
                End If
                strInterest = ""
                strRecruited = ""

                ' The thumbs-up icon needs both known status and positive interest.
                If isold = True Then
                    If r.GetInterest(League.TeamLoaded) > 0 Then
                        strInterest = "<i class='thumbs up icon'></i>"
                    End If
                End If

                ' The bullhorn icon depends only on points spent, regardless of isold.
                If r.PointsSpent(League.TeamLoaded) > 0 Then
                    strRecruited = "<i class='bullhorn icon'></i>"
                End If
            End If

            ' CardOrder positions start at 1 and match the table rows in order.
            iCount = iCount + 1
            CardOrder(iCount) = r.RecruitID
            ' The data-sort attributes give the table sorter raw values (position code, last name,
            ' state and numeric height), while the cells show formatted text. Stats use one
            ' decimal place, so 12.345 shows as 12.3.
            sb.Append("<tr><td>" & r.RecruitID & _
                          "</td><td data-sort=" & r.Position & ">" & ConvertPosition(r.Position) & _
                          "</td><td data-sort=" & r.GetLastName & "><a recruitID=" & r.RecruitID & " class='recruit-link'>" & strRecruitName & "</a>" & _
                          "</td><td data-sort=" & r.GetHomeState & ">" & r.GetHomeTown & ", " & r.GetHomeState & _
                          "</td><td data-sort=" & r.Height & ">" & r.GetDisplayHeight & _
                          "</td><td>" & r.Weight & " lbs" & _
                          "</td><td>" & Format(r.PPG, "0.0") & _
                          "</td><td>" & Format(r.APG, "0.0") & _
                          "</td><td>" & Format(r.RPG, "0.0") & _
                          "</td><td>" & Format(r.SPG, "0.0") & _
                          "</td><td>" & Format(r.BPG, "0.0") & _
                          "</td><td>" & strInterest & _
                          "</td><td>" & strRecruited & _
                          "</td></tr>")

            r = Nothing
        Next
        sb.Append("</tbody>")
        ' Only the table markup is returned. The selector tiles were already written into the page
        ' directly.
        Return (sb.ToString)
    End Function

    Public Function loadUpdateMagCardOrder(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim listcounter As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "listcounter", Nothing)
        Dim recruitid As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "recruitid", Nothing)

        ' Overwrites one position with the recruit the page reports, so later readers of CardOrder
        ' see the order the page chose.
        CardOrder(listcounter) = recruitid


        Return Nothing
    End Function


End Class
