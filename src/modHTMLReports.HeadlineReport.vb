' Writes a season headlines page as an HTML file into the current save's folder. The target path
' is built from the application directory, the save name and sPath, and the folder is created if
' missing. The page head and a three-column layout are written line by line through file number 4.
' Every MediaNews row with a StoryValue of at least 10 is read newest day first and becomes three
' table rows (a coloured title bar, the story and the date), gathered in a StringBuilder and
' written in a single call.
Imports System.Text
Imports System.Drawing
Imports EVVITO.ModGlobals

Partial Module modHTMLReports

    ' Purpose : Creates the headlines HTML file
    Public Sub CreateHeadlineReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")

        Dim l_rs1 As New List(Of Dictionary(Of String, Object))

        Dim l_sHTML As New StringBuilder
        Dim bgrd As String

        ' Empty arguments fall back to defaults, and because the parameters are ByRef, the
        ' caller's own variables receive these default values too.
        If sPath = "" Then sPath = "\HTML\"
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sImage = "" Then sImage = "../../../HTML/images/"
        ' The folder is created only when it does not already exist, so repeated runs reuse it.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)


        ' Output mode creates or overwrites Headlines.html. File number 4 is fixed, so no other
        ' code may hold that number open while this runs.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & "Headlines.html", OpenMode.Output)
        ' Everything written after the open sits inside Try so that Finally always releases file
        ' number 4.
        Try

        PrintLine(4, "<html>")
        PrintLine(4, "<head>")

        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        PrintLine(4, "<title>" & League.SeasonID & " " & League.GetLeagueName()(0) & " Headlines</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")

        ' When the save has a custom.txt, its whole text is inserted unchanged right after the
        ' body opens, through the shared fileReader variable.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt") = True Then
            fileReader = My.Computer.FileSystem.ReadAllText((My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt"))
            PrintLine(4, fileReader)
        End If
        ' Layout is a 10% spacer, an 80% white content column and a closing 10% spacer.
        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")

        PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " Headlines</font></h2>")
        PrintLine(4, "<table class='ui small basic table' style='width:100%;'>")

        ' Only stories scoring 10 or more are listed, and Day DESC puts the latest first.
        l_rs1 = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE StoryValue >= 10 ORDER BY Day DESC")

        For Each element In l_rs1
            ' A MainTeam above zero ties the story to a team, which supplies the bar colour and
            ' logo. Otherwise a black bar with the league logo is used.
            If element("MainTeam") > 0 Then
                ' PrimeColor is read as an OLE colour, which keeps red in the low byte, so a
                ' stored 255 gives a red bar.
                bgrd = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(TeamList.Item(element("MainTeam")).PrimeColor)))
                ' P titles link to the player's page named by UniquePID, and T titles link to the
                ' team's roster page. R, C and any other type show the title without a link.
                If element("PersonType") = "P" Then
                    l_sHTML.Append("<tr style='background-color:" & bgrd & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(element("MainTeam")).GetLogoPath & "' height='15' width='15'> <a style='color:white ;text-decoration: none' href=" & PlayerList.Item(element("RefID")).UniquePID & ".html>" & element("Title") & "</a></td></tr>")
                ElseIf element("PersonType") = "R" Then
                    l_sHTML.Append("<tr style='background-color:" & bgrd & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(element("MainTeam")).GetLogoPath & "' height='15' width='15'>" & element("Title") & "</td></tr>")
                ElseIf element("PersonType") = "C" Then
                    l_sHTML.Append("<tr style='background-color:" & bgrd & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(element("MainTeam")).GetLogoPath & "' height='15' width='15'>" & element("Title") & "</td></tr>")
                ElseIf element("PersonType") = "T" Then
                    l_sHTML.Append("<tr style='background-color:" & bgrd & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(element("MainTeam")).GetLogoPath & "' height='15' width='15'> <a style='color:white ;text-decoration: none' href=" & TeamList.Item(element("MainTeam")).GetTeamAbbrev() & "_Roster.html>" & element("Title") & "</a></td></tr>")
                Else
                    l_sHTML.Append("<tr style='background-color:" & bgrd & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(element("MainTeam")).GetLogoPath & "' height='15' width='15'>" & element("Title") & "</td></tr>")
                End If
            Else
                ' Element 1 of the league logo path result is appended to sLogo for the image
                ' source.
                l_sHTML.Append("<tr style='background-color:black; color:white;'><td style='font-size:15px'><image src='" & sLogo & League.GetLogoPath()(1) & "' height='15' width='15'> " & element("Title") & "</td></tr>")
            End If
            ' Story text and the formatted day follow each title row in smaller white rows.
            l_sHTML.Append("<tr style='background-color:white;'><td style='font-size:13px'>" & element("Story") & "</td></tr>")
            l_sHTML.Append("<tr style='background-color:white; color:gray;'><td style='font-size:11px'>" & ConvertShortDate(element("Day")) & "</td></tr>")
        Next

        l_sHTML.Append("</tbody>")

        ' The whole accumulated table body is written in one PrintLine.
        PrintLine(4, l_sHTML.ToString)

        PrintLine(4, "</table>")
        PrintLine(4, "<br><table width='100%'>")
        ' Fixed footer credit line below the headlines table.
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Wolverine Studios' href='http://www.wolverinestudios.com'>http: //www.wolverinestudios.com</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "</div>")

        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")
        Finally
        ' Runs whether or not writing failed, so the handle is freed for the next report that uses
        ' number 4.
        FileClose(4)
        End Try

    End Sub


End Module
