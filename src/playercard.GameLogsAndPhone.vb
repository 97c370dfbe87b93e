' Builds the HTML for two views of the selected player's card: a per-game stats table and a phone
' conversation panel. ShowPCGameLogs reads the player at g_SelectedPID from PlayerList and returns
' the table's header and body markup as a string. ShowPhone returns nothing useful. Instead, it
' resets the shared conversation fields (iChoice, iSubjectList, iCallerList, sType) and writes the
' caller's picture, name, greeting and three reply buttons straight into page elements through
' g_webUI.html. Both methods rely on g_SelectedPID already pointing at a valid player.
Imports ElectricUI

Partial Public Class playercard
    Implements IPageModal

    ''' <summary>
    ''' No return type is declared. The result holds only the thead and tbody parts, so the caller
    ''' must supply the enclosing table element.
    ''' </summary>
    Public Function ShowPCGameLogs()
        Dim sb As New System.Text.StringBuilder

        ' The header lists 22 columns in the same order as the cells appended for each row. A new
        ' stat needs a header cell and a row cell at the same position, or the columns will shift.
        sb.Append("<thead><tr>" & _
            "<th>Team</th>" & _
            "<th>Date</th>" & _
            "<th>Opponent</th>" & _
            "<th>Start</th>" & _
            "<th>MIN</th>" & _
            "<th>FGM</th>" & _
            "<th>FGA</th>" & _
            "<th>3PM</th>" & _
            "<th>3PA</th>" & _
            "<th>FTM</th>" & _
            "<th>FTA</th>" & _
            "<th>ORB</th>" & _
            "<th>DRB</th>" & _
            "<th>REB</th>" & _
            "<th>AST</th>" & _
            "<th>PF</th>" & _
            "<th>STL</th>" & _
            "<th>TOV</th>" & _
            "<th>BLK</th>" & _
            "<th>PTS</th>" & _
            "<th>+/-</th>" & _
            "<th><i class='file archive outline icon'></i></th>" & _
            "</tr></thead>")

        sb.Append("<tbody>")
        With PlayerList.Item(g_SelectedPID)

            Dim iGameCount As Integer = .clsGameStatsList.Count
            Dim i As Integer, sIsStarter As String, sMinutes As String, sBoxscore As String

            ' The list is read from 1 to Count, so its indexing is 1-based. A player with no games
            ' yields the header plus an empty tbody.
            For i = 1 To iGameCount

                If (.clsGameStatsList.Item(i).Starter = True) Then
                    sIsStarter = "<i class='check icon'></i>"
                Else
                    sIsStarter = " "
                End If

                ' A game with zero minutes shows "DNP" in the MIN column, but its other stat cells
                ' are still printed as usual.
                If (.clsGameStatsList.Item(i).Minutes = 0) Then
                    sMinutes = "DNP"
                Else
                    sMinutes = .clsGameStatsList.Item(i).Minutes
                End If

                ' The game ID goes in a boxscoreID attribute, not an href, so the link itself
                ' navigates nowhere.
                sBoxscore = "<a boxscoreID = " & .clsGameStatsList.Item(i).GetGameID() & " class='boxscore-link'>" & _
                            "<i class='file archive outline icon'></i>" & _
                            "</a>"

                ' REB is not stored and is computed per row as offensive plus defensive rebounds.
                ' For example, 3 ORB and 5 DRB give 8.
                sb.Append("<tr>" & _
                    "<td>" & TeamList.Item(.clsGameStatsList.Item(i).TeamID).GetSchoolName() & "</td>" & _
                    "<td>" & ConvertDate(.clsGameStatsList.Item(i).GameDate + 196) & "</td>" & _
                    "<td>" & TeamList.Item(.clsGameStatsList.Item(i).OpponentID).GetSchoolName() & "</td>" & _
                    "<td>" & sIsStarter & "</td>" & _
                    "<td>" & sMinutes & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FGM & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FGA & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FG3PM & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FG3PA & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FTM & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).FTA & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).ORebs & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).DRebs & "</td>" & _
                    "<td>" & (.clsGameStatsList.Item(i).ORebs + .clsGameStatsList.Item(i).DRebs) & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Assists & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Fouls & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Steals & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Turnovers & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Blocks & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).Points & "</td>" & _
                    "<td>" & .clsGameStatsList.Item(i).PlusMinus & "</td>" & _
                    "<td>" & sBoxscore & "</td>" & _
                    "</tr>")

            Next
        End With
        sb.Append("</tbody>")

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Always returns Nothing. All of its effect is on shared fields and page content.
    ''' </summary>
    Public Function ShowPhone() As Object

        ' The three choice slots and the subject list are cleared to 0, so each call starts the
        ' conversation from a reset state.
        iChoice(1) = 0
        iChoice(2) = 0
        iChoice(3) = 0

        iSubjectList = 0

        ' The caller is whichever player the card is currently showing.
        iCallerList = g_SelectedPID
        sType = "playerinstruct1"

        Dim html As String

        Dim player As String = "disk://graphics/players/" + PlayerList.Item(iCallerList).GetPhoto
        g_webUI.html("#pcimgcaller", "<img src='" & player & "' style='max-width:98px; max-height:135px'>", False)

        ' For a photo under "fac/" or the default image, a jersey using the team's logo is layered
        ' in. For any other photo, the jersey slot is given an empty image.
        If PlayerList.Item(iCallerList).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(iCallerList).GetPhoto = "default.png" Then
            Dim logoFilename As String = TeamList.Item(PlayerList.Item(iCallerList).TeamID).GetLogoPath
            g_webUI.html("#pcimgclothestop", "<img src='disk://graphics/players/jerseys/" & logoFilename & "' style='max-width:98px; max-height:135px'>", False)
        Else
            g_webUI.html("#pcimgclothestop", "<img src=''>", False)
        End If

        g_webUI.html("#pccallername", "<h2>" & PlayerList.Item(iCallerList).GetFirstName & " " & PlayerList.Item(iCallerList).GetLastName & "</h2>", False)
        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Hey Coach. What's up?</div>", False)

        ' Each reply button gets its own id, from btn-response1pc to btn-response3pc, so a click
        ' on one can be told apart from the others.
        html = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
        html += "<i class='quote left icon'></i>"
        html += "Lets talk about your game"
        html += "</button><br /><br /><br />"
        html += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
        html += "<i class='quote left icon'></i>"
        html += "I want to discuss your attitude"
        html += "</button><br /><br /><br />"
        html += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
        html += "<i class='quote left icon'></i>"
        html += "We need to talk about your grades"
        html += "</button>"
        g_webUI.html("#pcresponsearea", html & "", False)

        Return Nothing
    End Function

End Class
