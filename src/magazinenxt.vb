Imports ElectricUI
Imports ElectricUI.HelperLib
Imports ElectricUI.Au
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Shows a recruiting magazine page that lists the recruits of one report from RecruitReportList as
''' ranked rows. OnLoadStart records the previous form and marks this one active. OnLoadEnd fills
''' the window title with the league name, adds the league logo when that file exists, and shows
''' today's date. loadShowNXT is called from the page with a report number; it refills the shared
''' CardOrder array with that report's player IDs in slot order and then builds one HTML block of
''' rows that replaces the display area.
''' </summary>
Public Class magazinenxt
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Saving the active form into sLastForm before overwriting it keeps a one-step record of where
    ''' the user came from.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "NXTHoops"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim strTime As String
        Dim strTitle As String

        strTitle = League.GetLeagueName()

        If FileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & strTitle)
        Else
            webui.setCenterWindowRegion(strTitle)
        End If

        strTime = GetToday()
        webui.setRightWindowRegion(strTime)

        ShowLeagueBanner(-1, "NXT HOOPS")

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Draws one report. r comes from the page's iReport value; it picks both the header logo and
    ''' the entry in RecruitReportList, and it decides whether national or regional ranks are shown.
    ''' </summary>
    Function loadShowNXT(webui As WebUI, jsonObj As Object) As Object
        Dim LeagueList As New List(Of Dictionary(Of String, Object))
        Dim r As Integer
        Dim strHTML As String
        Dim i As Integer
        Dim s As String
        Dim x As Integer
        Dim strImage As String

        r = getValueFromJSDataObject(jsonObj, "iReport", Nothing)

        ' Reports 1 to 5 each have their own header image; any other number, including 6 and 7,
        ' gets the nxt_150 image.
        If r = 1 Then
            strHTML = "<img src='exe://leaguemedia/nxt_ae.png' style='width:85px; height:50px'>"
        ElseIf r = 2 Then
            strHTML = "<img src='exe://leaguemedia/nxt_se.png' style='width:85px; height:50px'>"
        ElseIf r = 3 Then
            strHTML = "<img src='exe://leaguemedia/nxt_mw.png' style='width:85px; height:50px'>"
        ElseIf r = 4 Then
            strHTML = "<img src='exe://leaguemedia/nxt_gp.png' style='width:85px; height:50px'>"
        ElseIf r = 5 Then
            strHTML = "<img src='exe://leaguemedia/nxt_w.png' style='width:85px; height:50px'>"
        Else
            strHTML = "<img src='exe://leaguemedia/nxt_150.png' style='width:85px; height:50px'>"
        End If

        webui.html("#viewinglogo", strHTML, False)

        ClearCardOrder()

        Dim intAmount As Integer

        ' Report 7 holds 150 slots and every other report holds 200; the same count bounds both
        ' loops below.
        If r = 7 Then
            intAmount = 150
        Else
            intAmount = 200
        End If

        ' CardOrder is cleared first so no IDs from a longer previous report remain; empty slots
        ' copy their zero ID across unchanged.
        For i = 1 To intAmount
            CardOrder(i) = RecruitReportList(r).GetPlayer(i)
        Next

        strHTML = "<div class='ui three column grid'>"

        For i = 1 To intAmount
            ' Slots with no player (ID 0 or less) produce no row, so a partly filled report shows
            ' fewer rows.
            If RecruitReportList(r).GetPlayer(i) > 0 Then
                With RecruitList(RecruitReportList(r).GetPlayer(i))
                    strHTML = strHTML & "<div class='ui column' style='width:70px; height:92px'>"
                    ' Report 7 shows each recruit's national rank, and all other reports show the
                    ' regional rank; index 1 is used for every rank getter in this method.
                    If r = 7 Then
                        strHTML = strHTML & "<center><div class='ui huge label' style='background-color:transparent; color:white; margin-top:10px'>" & .GetNationalRank(1) & "</div></center>"
                    Else
                        strHTML = strHTML & "<center><div class='ui huge label' style='background-color:transparent; color:white; margin-top:10px'>" & .GetRegionRank(1) & "</div></center>"
                    End If
                    strHTML = strHTML & "</div>"
                    ' Movement badge: when there is a previous rank, an improvement shows an up
                    ' arrow and the gain (previous minus current), plus a bolt when the previous
                    ' rank exceeds the slot position i by more than 10. For example, previous rank
                    ' 30 with current rank and slot both 12 gives a bolt, an up arrow and 18.
                    ' Otherwise, a down arrow appears when slot i lies below the previous rank; if
                    ' not, the badge shows (NC).
                    If r = 7 Then
                        If .GetNationalRankLast(1) > 0 Then
                            If .GetNationalRank(1) < .GetNationalRankLast(1) Then
                                If CInt(.GetNationalRankLast(1) - i) > 10 Then
                                    s = "<i class='yellow bolt icon'></i><i class='green angle double up icon'></i>" & CInt(.GetNationalRankLast(1) - .GetNationalRank(1))
                                Else
                                    s = "<i class='green angle double up icon'></i>" & CInt(.GetNationalRankLast(1) - .GetNationalRank(1))
                                End If
                            ElseIf i > .GetNationalRankLast(1) Then
                                s = "<i class='red angle double down icon'></i>" & CInt(.GetNationalRank(1) - .GetNationalRankLast(1))
                            Else
                                s = "(NC)"
                            End If
                        Else
                            ' A recruit with no previous national rank counts as newly entered and
                            ' shows a bolt with 151 minus the rank, so rank 40 shows 111.
                            s = "<i class='yellow bolt icon'></i><i class='green angle double up icon'></i>" & CInt(151 - .GetNationalRank(1))
                        End If
                    Else
                        If .GetRegionRankLast(1) > 0 Then
                            If .GetRegionRank(1) < .GetRegionRankLast(1) Then
                                If CInt(.GetRegionRankLast(1) - i) > 10 Then
                                    s = "<i class='yellow bolt icon'></i><i class='green angle double up icon'></i>" & CInt(.GetRegionRankLast(1) - .GetRegionRank(1))
                                Else
                                    s = "<i class='green angle double up icon'></i>" & CInt(.GetRegionRankLast(1) - .GetRegionRank(1))
                                End If
                            ElseIf i > .GetRegionRankLast(1) Then
                                s = "<i class='red angle double down icon'></i>" & CInt(.GetRegionRank(1) - .GetRegionRankLast(1))
                            Else
                                s = "(NC)"
                            End If
                        Else
                            ' For regional reports the baseline is 151 for report 6 and intAmount
                            ' plus 1 otherwise, so a new recruit ranked 5 in report 2 shows 201 -
                            ' 5 = 196.
                            s = "<i class='yellow bolt icon'></i><i class='green angle double up icon'></i>" & CInt(If(r = 6, 151, intAmount + 1) - .GetRegionRank(1))
                        End If
                    End If
                    strHTML = strHTML & "<div class='ui column' style='width:200px; height:92px'>"
                    strHTML = strHTML & "<center><div class='ui big label' style='background-color:transparent; color:white; margin-top:15px'>" & s & "</div></center>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "<div class='ui column' style='width:1050px; height:92px'>"

                    ' The committed team's logo is drawn faintly behind the row as a watermark.
                    ' Uncommitted recruits get the same markup with an empty image, so every row
                    ' keeps the layout that the following grid's negative margin relies on.
                    If .CommittedTeam > 0 Then
                        strHTML = strHTML & "<div style='overflow:hidden; position:relative; left:350px; top:-15px; width:600px; height:92px'>"
                        strHTML = strHTML & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src=disk://graphics/logos/" & TeamList(.CommittedTeam).GetLogoPath & ">"
                        strHTML = strHTML & "</div>"
                        strHTML = strHTML & "<div class='ui five column grid' style='margin-top:-110px'>"
                    Else
                        strHTML = strHTML & "<div style='overflow:hidden; position:relative; left:350px; top:-15px; width:600px; height:92px'>"
                        strHTML = strHTML & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src=''>"
                        strHTML = strHTML & "</div>"
                        strHTML = strHTML & "<div class='ui five column grid' style='margin-top:-110px'>"
                    End If

                    strHTML = strHTML & "<div class='ui column' style='width:90px'>"
                    strHTML = strHTML & "<div class='image'>"
                    strHTML = strHTML & "<div class='parent'>"
                    strHTML = strHTML & "<div class='imgPhoto'>"
                    strHTML = strHTML & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:82px; max-height:60px'>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "<div class='imgJersey'>"
                    ' The jersey overlay appears only for photos from the fac folder or the
                    ' default photo. It uses the committed team's logo file name in the jerseys
                    ' folder, or FA.png when the recruit is uncommitted; real photos get an empty
                    ' overlay.
                    If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                        If .CommittedTeam > 0 Then
                            strImage = "disk://graphics/players/jerseys/" & TeamList(.CommittedTeam).GetLogoPath
                        Else
                            strImage = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        strImage = ""
                    End If
                    strHTML = strHTML & "<image src='" & strImage & "' style='max-width:82px; max-height:60px'>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "</div>"
                    ' Finds this recruit's first slot in the report and turns that slot's report
                    ' rank, doubled, into the small star markup; setting x to 200 ends the loop
                    ' after the match. Because the recruit came from this report, a match exists
                    ' at or before slot i. This reuses s after the movement badge has already been
                    ' appended.
                    For x = 1 To 200
                        If RecruitReportList(r).GetPlayer(x) = .RecruitID Then
                            s = GetRatingSmallStarCode(RecruitReportList(r).GetRank(x) * 2)
                            x = 200
                        End If
                    Next
                    strHTML = strHTML & "<div class='ui column' style='width:260px'>"
                    strHTML = strHTML & "<a recruitID=" & .RecruitID & " class='recruit-link'>"
                    strHTML = strHTML & "<div class='ui large label' style='background-color:transparent; color:white; margin-left:-10px; margin-top:12px'>" & UCase(.GetFirstName & " " & .GetLastName) & "</div><br>"
                    strHTML = strHTML & "<div style='margin-top:-10px'>" & s & "</div>"
                    strHTML = strHTML & "</a>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "<div class='ui column' style='width:100px'>"
                    strHTML = strHTML & "<div class='ui large label' style='background-color:transparent; color:white; margin-left:-10px; margin-top:1px'>" & ConvertPosition(.Position) & "<br>" & .GetDisplayHeight() & "<br>" & .Weight & " lbs.</div>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "<div class='ui column' style='width:300px'>"
                    strHTML = strHTML & "<div class='ui large label' style='background-color:transparent; color:white; margin-left:-10px; margin-top:8px'>" & .GetHomeTown & ", " & .GetHomeState & "<br>" & .GetHighSchool & "</div>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "<div class='ui column' style='width:300px'>"
                    ' Committed recruits show the school with its logo, as a filled label once
                    ' Signed is True and as an outlined (basic) label for a verbal commitment;
                    ' everyone else shows Undecided.
                    If .CommittedTeam > 0 Then
                        If .Signed = True Then
                            strHTML = strHTML & "<div class='ui grey inverted label' style='margin-top:13px'><image src='disk://graphics/logos/" & TeamList(.CommittedTeam).GetLogoPath & "' height='15px' width='15px'> Signed - " & TeamList(.CommittedTeam).GetSchoolName & "</div>"
                        Else
                            strHTML = strHTML & "<div class='ui grey inverted basic label' style='margin-top:13px'><image src='disk://graphics/logos/" & TeamList(.CommittedTeam).GetLogoPath & "' height='15px' width='15px'> Verbal - " & TeamList(.CommittedTeam).GetSchoolName & "</div>"
                        End If
                    Else
                        strHTML = strHTML & "<div class='ui large label' style='background-color:transparent; color:white; margin-left:-10px; margin-top:18px'>Undecided</div><br>"
                    End If
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "</div>"
                    strHTML = strHTML & "</div>"
                End With
            End If
        Next

        ' Closes the outer three-column grid; the finished markup replaces the content of
        ' #magdisplayarea in one call.
        strHTML = strHTML & "</div>" & vbCrLf

        webui.html("#magdisplayarea", strHTML, False)

        Return Nothing

    End Function

End Class
