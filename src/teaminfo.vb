' Builds and edits the team profile page for the team whose id is in League.TeamLoaded. OnLoadEnd
' reads that team from TeamList, writes HTML fragments into page elements by id with webui.html,
' and then fills the rival and award dropdowns. The public functions that take a WebUI and a
' JavaScript data object are called from the page. They open pickers, save edits, hand back values
' or show award history. Edits change the team record in place, then either reload
' html/teaminfo.html, which runs OnLoadEnd again, or redraw a single fragment through UpdateHome,
' UpdateAway or UpdateAlternate. The fields sColor and sAwardFile carry values between these
' calls.
Imports ElectricUI
Imports System.Windows.Forms
Imports System.Text

''' <summary>
''' Every handler works on TeamList.Item(League.TeamLoaded), so a team must already be loaded when
''' the page opens. TeamList is treated as indexed by team id: getTeams reads Item(i) from 1 up and
''' later Item(TeamID). An id of 0 means no team, both in NCRival and in the coach slots.
''' </summary>
Public Class teaminfo
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Primary team color as an HTML color string. OnLoadEnd sets it on every load and returnItems
    ''' hands it to the page. If it is empty, returnItems rebuilds it from PrimeColor, or uses black
    ''' when no team is loaded.
    ''' </summary>
    Dim sColor As String
    ''' <summary>
    ''' Trophy image URL chosen by loadShowAward for the option being shown; it is assigned before
    ''' it is written out in that same call.
    ''' </summary>
    Dim sAwardFile As String

    ''' <summary>
    ''' The previous value of sActiveForm is copied into sLastForm before it is overwritten.
    ''' Swapping these two lines would leave "TeamInfo" in both globals and lose the page the user
    ''' came from.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "TeamInfo"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    ''' <summary>
    ''' Fills every fragment of the page in one pass. Each block builds a string and writes it to
    ''' one element id, so the blocks can be reordered freely, with one exception: the rival editor
    ''' markup that holds #ddselectrival must be written before getTeams fills that menu at the end.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim teamDataList As New List(Of Dictionary(Of String, Object))
        Dim i As Integer
        Dim s As String
        Dim t As String

        Dim htmString As String

        ' The league name is shown on its own, or after the league logo when that file is found.
        t = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & t)
        Else
            webui.setCenterWindowRegion(t)
        End If

        ' GetToday supplies the date text shown in the right window region.
        s = GetToday()
        webui.setRightWindowRegion(s)

        ' Inside this block every member that starts with a dot belongs to the loaded team's
        ' record in TeamList.
        With TeamList.Item(League.TeamLoaded)
            ' The team stores colors as OLE integers. FromOle turns one into a Color and ToHtml
            ' turns that into a CSS color string. sColor is reset on each load, so switching teams
            ' also switches the color that returnItems reports.
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))

            'record
            webui.html("#record", CStr(.TeamWins + .Wins) & "-" & CStr(.TeamLosses + .Losses), False)

            ' The record adds the Team* totals to the current Wins and Losses. The guard keeps the
            ' division below from dividing by zero when a team has played no games in either
            ' count.
            If .TeamWins + .TeamLosses + .Wins + .Losses > 0 Then
                ' Example: TeamWins 100 plus Wins 20 gives 120, and TeamLosses 60 plus Losses 20
                ' gives 80, so 120 / 200 = 0.6. The ".000" pattern prints that as ".600" with no
                ' leading zero; an unbeaten team prints "1.000".
                webui.html("#winpct", Format((.TeamWins + .Wins) / (.TeamWins + .TeamLosses + .Wins + .Losses), ".000") & "", False)
            Else
                ' With no games at all, a winning percentage of zero is shown instead of dividing.
                webui.html("#winpct", ".000", False)
            End If

            'champs
            webui.html("#confchamps", CStr(.TeamConfChamp) & "", False)
            webui.html("#natchamps", CStr(.TeamChampionships) & "", False)

            '------------------------------------------------------------------------
            'info div #1

            htmString = ""
            ' Each entry in this column is a black label followed by its value and two line
            ' breaks. Later blocks on the page use the same pattern, so keep it when adding rows.
            htmString = "<div class='ui one column grid'>"
            htmString = htmString & "<div class='ui column'>"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Team Prestige</div>"
            ' Team prestige is the sum of current and historical prestige, shown out of 100. For
            ' example, 40 plus 35 prints "75 / 100" followed by the markup GetPrestigeStarCode
            ' returns for 75.
            htmString = htmString & CStr(.CurrentPrestige + .HistoricalPrestige) & " / 100 " & GetPrestigeStarCode(.CurrentPrestige + .HistoricalPrestige) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Conf. Prestige</div>"
            ' Conference prestige is looked up in ConferenceList through the team's ConferenceID,
            ' so that id must exist in ConferenceList.
            htmString = htmString & CStr(ConferenceList.Item(.ConferenceID).Prestige) & " / 100 " & GetPrestigeStarCode(ConferenceList.Item(.ConferenceID).Prestige) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>SAT Minimum</div>"
            ' GetMinTestScore is given the loaded team's id rather than its record.
            htmString = htmString & GetMinTestScore(League.TeamLoaded) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Facilities</div>"
            htmString = htmString & ConvertToLetter(.Facilities) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Academics</div>"
            htmString = htmString & ConvertToLetter(.Academics) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Non-Conf Rival</div>"
            ' NCRival holds a team id, with 0 meaning no rival. Any other value is used directly
            ' as an index into TeamList to read the rival's school name.
            If .NCRival = 0 Then
                htmString = htmString & "NONE<br /><br />"
            Else
                htmString = htmString & TeamList.Item(.NCRival).GetSchoolName & "<br /><br />"
            End If

            'edit rival button
            htmString = htmString & "<button type = 'button' class='ui labeled icon fluid on-page mini button' id='btnEditNCRival'>"
            htmString = htmString & "<i class='edit icon'></i>"
            htmString = htmString & "Edit Non-Conference Rival"
            htmString = htmString & "</button><br />"

            htmString = htmString & "</div>"
            htmString = htmString & "</div>"

            ' The first info column is written only after the rival button markup has been
            ' appended, so the button sits at the bottom of #teaminfo1.
            webui.html("#teaminfo1", htmString & "", False)

            '------------------------------------------------------------------------
            'info div #2

            htmString = ""
            htmString = "<div class='ui one column grid'>"
            htmString = htmString & "<div class='ui column'>"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>School</div>"
            ' The second column shows the identity fields that loadEditTeam lets the user change
            ' and loadAcceptEditTeam saves.
            htmString = htmString & .GetSchoolName & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Mascot</div>"
            htmString = htmString & .GetMascotName & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Abbreviation</div>"
            htmString = htmString & .GetTeamAbbrev & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Arena</div>"
            htmString = htmString & .GetArena & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Arena Capacity</div>"
            ' The "0,000" pattern always prints at least four digits. 18500 becomes "18,500", but
            ' 800 would print as "0,800".
            htmString = htmString & Format(.Capacity, "0,000") & "<br /><br />"
            htmString = htmString & "</div>"
            htmString = htmString & "</div>"

            ' City and State are put in a two-column grid. Its negative top margin pulls them up
            ' under the column above.
            htmString = htmString & "<div class='ui two column grid' style='margin-top:-25px'>"
            htmString = htmString & "<div class='ui column'>"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>City</div>"
            htmString = htmString & .GetCityName & "<br /><br />"
            htmString = htmString & "</div>"

            htmString = htmString & "<div class='ui column'>"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>State</div>"
            htmString = htmString & .GetState & "<br /><br />"
            htmString = htmString & "</div>"
            htmString = htmString & "</div>"

            '---
            webui.html("#teaminfo2", htmString & "", False)

            '------------------------------------------------------------------------
            'budget div

            htmString = ""
            htmString = "<div class='ui one column grid'>"
            htmString = htmString & "<div class='ui column'>"

            ' Starts at zero and adds only the filled assistant slots, so a staff with no
            ' assistants costs 0.
            Dim coachCost As Integer = 0
            Dim recruitCost As Integer

            ' Only coach slots 2 to 4 are counted, which matches the "Asst. Coach Costs" label;
            ' slot 1 is left out. An id of 0 marks an empty slot and is skipped rather than looked
            ' up in CoachList.
            For i = 2 To 4
                If .GetCoachID(i) > 0 Then
                    coachCost = coachCost + CoachList.Item(.GetCoachID(i)).ContractPerYear
                End If
            Next

            ' Recruiting cost is not stored; it is whatever part of the starting budget is spent
            ' but not explained by coaches or facilities. Example: OrigBudget 1,000,000,
            ' CurrentBudget 200,000, coaches 300,000, and facilities 100,000 + 50,000 + 50,000
            ' give 1,000,000 − 200,000 − 300,000 − 200,000 = 300,000.
            recruitCost = .OrigBudget - .CurrentBudget - coachCost - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend

            ' HtmString and htmString are the same variable, because Visual Basic names are not
            ' case-sensitive. This block continues the string begun above.
            HtmString = HtmString & "<div class='ui black horizontal labelcolor label'>Starting Budget</div>"
            HtmString = HtmString & Format(.OrigBudget, "0,000") & "<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor2 label'>Asst. Coach Costs</div>"
            HtmString = HtmString & Format(coachCost, "0,000") & "<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor2 label'>Facilities - Training</div>"
            ' Each facility line shows the amount spent and then the team's rank for that area,
            ' for example "250,000 (#12)".
            HtmString = HtmString & Format(.FacTrainSpend, "0,000") & " (#" & CStr(.FacTrainRank) & ")<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor2 label'>Facilities - Amenities</div>"
            HtmString = HtmString & Format(.FacAmenitySpend, "0,000") & " (#" & CStr(.FacAmenityRank) & ")<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor2 label'>Facilities - Wellness</div>"
            HtmString = HtmString & Format(.FacWellnessSpend, "0,000") & " (#" & CStr(.FacWellnessRank) & ")<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor2 label'>Recruiting Costs</div>"
            HtmString = HtmString & Format(recruitCost, "0,000") & "<br /><br />"

            HtmString = HtmString & "<div class='ui black horizontal labelcolor label'>Remaining Budget</div>"
            ' The "0,000" pattern would pad small values, printing 950 as "0,950". Amounts under
            ' 1000, including negative ones such as -5000, are therefore printed with CStr
            ' instead.
            If .CurrentBudget >= 1000 Then
                HtmString = HtmString & Format(.CurrentBudget, "0,000") & "<br />"
            Else
                HtmString = HtmString & CStr(.CurrentBudget) & "<br />"
            End If

            HtmString = HtmString & "</div>"
            HtmString = HtmString & "</div>"

            webui.html("#budgetinfo", HtmString & "", False)

            '------------------------------------------------------------------------
            ' edit non conf rival div
            htmString = "<div style='margin-left:25px'>"
            htmString = htmString & "<br><br><sup style='color: #7E8084'>Select Conference</sup><br>"
            htmString = htmString & "<div class='ui selection inverted dropdown' style='width:350px' id='rivalselect'>"
            htmString = htmString & "<input type='hidden' name='selectedrival'>"
            htmString = htmString & "<i class='dropdown icon'></i>"
            htmString = htmString & "<div class='default text'>Choose Rival</div>"
            htmString = htmString & "<div id='ddselectrival' class='menu'>"
            htmString = htmString & "</div>"
            htmString = htmString & "</div>"
            htmString = htmString & "<br><br></div>"

            webui.html("#editrivals", htmString & "", False)


            '------------------------------------------------------------------------
            'team logo

            s = "disk://graphics/logos/" & .GetLogoPath()
            webui.html("#imgteamlogo", "<img src='" & s & "' style='width:150px; height:150px; margin-left:60px'>", False)

            '------------------------------------------------------------------------
            'court pic

            If fileExists(League.GetCourtPath & .GetCourtPath) = True Then
                ' The court image is used only when the file exists under League.GetCourtPath.
                ' Otherwise the fixed default court image below is shown, so the box is never
                ' empty.
                s = "disk://graphics/courts/" & .GetCourtPath()
            Else
                s = "disk://graphics/courts/assn/ddscb.jpg"
            End If

            webui.html("#imgteamcourt", "<img src='" & s & "' style='width:317px; height:150px'>", False)

            '------------------------------------------------------------------------
            'home jersey
            htmString = ""
            ' prime and outline are reused for the home, away and alternate kits and then for the
            ' plain color swatches; each block sets them before use.
            Dim prime As String
            Dim outline As String

            ' For each kit, the number fill color and number outline color are converted from OLE
            ' integers to CSS colors.
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorHome))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorHome))

            ' The jersey markup is built only when the jersey file exists under
            ' League.GetJerseyPath. Otherwise both the large and small views get an empty image.
            If fileExists(League.GetJerseyPath & .GetHomeJerseyPath) = True Then
                s = "disk://graphics/jerseys/" & .GetHomeJerseyPath()

                ' The large view stacks three layers: the model photo, the jersey image on top of
                ' it, and a sample number centered over both.
                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                ' The fixed sample number 23 is filled with the number color and stroked with the
                ' outline color, so both color choices show on the kit.
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                webui.html("#imghomej", htmString & "", False)

                'front
                htmString = "<div class='jerseypic' style='position:absolute'>"
                ' The small front view reuses the model and jersey layers without the number,
                ' capped in size by the inline styles.
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"

                webui.html("#imghomejF", htmString & "", False)
            Else
                webui.html("#imghomej", "<img src=''>", False)
                webui.html("#imghomejF", "<img src=''>", False)
            End If

            ' The color swatches are drawn whether or not the jersey file exists, so colors can
            ' still be edited for a team with no kit image.
            webui.html("#homenumber", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)
            webui.html("#homenumberoutline", "<div class='ui massive circular label' style='background-color:" & outline & "'></div>", False)

            '------------------------------------------------------------------------
            'away jersey
            htmString = ""
            ' The away kit follows the same steps as the home kit, using the away colors and file
            ' and writing to the #imgaway* elements.
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorAway))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorAway))

            ' A missing away jersey file clears both away views, just as for the home kit.
            If fileExists(League.GetJerseyPath & .GetAwayJerseyPath) = True Then
                s = "disk://graphics/jerseys/" & .GetAwayJerseyPath()

                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"

                webui.html("#imgawayj", htmString & "", False)

                'front
                htmString = "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"

                webui.html("#imgawayjF", htmString & "", False)
            Else
                webui.html("#imgawayj", "<img src=''>", False)
                webui.html("#imgawayjF", "<img src=''>", False)
            End If

            webui.html("#awaynumber", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)
            webui.html("#awaynumberoutline", "<div class='ui massive circular label' style='background-color:" & outline & "'></div>", False)

            '------------------------------------------------------------------------
            'alt1 jersey
            htmString = ""
            ' The alternate kit repeats the pattern with the alternate colors and the #imgalt1*
            ' and #alt1* element ids.
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorAlternate))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorAlternate))

            ' The alternate jersey file is checked under the same jersey folder as the home and
            ' away kits.
            If fileExists(League.GetJerseyPath & .GetAlternateJerseyPath) = True Then
                s = "disk://graphics/jerseys/" & .GetAlternateJerseyPath()

                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"

                webui.html("#imgalt1j", htmString & "", False)

                'front
                htmString = "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & s & "' style='max-height:100px'; max-width:44px'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"

                webui.html("#imgalt1jF", htmString & "", False)

            Else
                webui.html("#imgalt1j", "<img src=''>", False)
                webui.html("#imgalt1jF", "<img src=''>", False)
            End If

            webui.html("#alt1number", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)
            webui.html("#alt1numberoutline", "<div class='ui massive circular label' style='background-color:" & outline & "'></div>", False)

            'misc
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorAlternate))
            ' #altnumber gets a second swatch of the alternate number color, separate from
            ' #alt1number above.
            webui.html("#altnumber", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)

            ' Primary and secondary team colors get plain swatches. loadEditPrimeColor and
            ' loadEditSecondColor change these colors.
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))
            webui.html("#primecolor", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)

            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.SecondColor))
            webui.html("#secondcolor", "<div class='ui massive circular label' style='background-color:" & prime & "'></div>", False)

            '------------------------------------------------------------------------
            'maintourney
            htmString = ""
            ' Main tournament history. The two middle labels are the round names returned by
            ' League.GetMainTourn16 and League.GetMainTourn4, so they follow the league's
            ' settings.
            htmString = htmString & "<div class='ui one column grid' style='margin-top:3px'>"
            htmString = htmString & "<div class='ui column'>"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>Appearances</div>"
            htmString = htmString & CStr(.TeamMainTournAppear) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>" & League.GetMainTourn16 & "</div>"
            htmString = htmString & CStr(.TeamSweet16s) & "<br /><br />"
            htmString = htmString & "<div class='ui black horizontal labelcolor label'>" & League.GetMainTourn4 & "</div>"
            htmString = htmString & CStr(.TeamFinal4s) & "<br />"
            htmString = htmString & "</div>"
            htmString = htmString & "</div>"

            webui.html("#maintourney", htmString & "", False)

            'main tourney header
            webui.html("#mainheader", League.GetMainTourn & " TOURNAMENT", False)

            '------------------------------------------------------------------------
            'othertourney
            htmString = "<div class='ui one column grid' style='margin-top:-2px'>"
            ' The second, third and fourth tournaments each get a grey header made from the
            ' league's tournament name, followed by appearance and championship counts.
            htmString = htmString & "<div class='ui column'>"

            htmString = htmString & "<h4 class='ui inverted header'>"
            htmString = htmString & "<div class='content' style='color:#888888'>"
            ' The two non-breaking spaces indent the header text, because ordinary spaces at the
            ' start of HTML text would collapse.
            htmString = htmString & "&nbsp;&nbsp;" & League.GetSecondTourn & " Tournament"
            htmString = htmString & "</div>"
            htmString = htmString & "</h4>"

            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Appearances</div>"
            htmString = htmString & CStr(.TeamSecondTournAppear) & "<br /><br>"
            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Championships</div>"
            htmString = htmString & CStr(.TeamSecondTournChamps) & "<br />"

            htmString = htmString & "<h4 class='ui inverted header'>"
            htmString = htmString & "<div class='content' style='color:#888888'>"
            htmString = htmString & "&nbsp;&nbsp;" & League.GetThirdTourn & " Tournament"
            htmString = htmString & "</div>"
            htmString = htmString & "</h4>"

            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Appearances</div>"
            htmString = htmString & CStr(.TeamThirdTournAppear) & "<br /><br>"
            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Championships</div>"
            htmString = htmString & CStr(.TeamThirdTournChamps) & "<br />"

            htmString = htmString & "<h4 class='ui inverted header'>"
            htmString = htmString & "<div class='content' style='color:#888888'>"
            htmString = htmString & "&nbsp;&nbsp;" & League.GetFourthTourn & " Tournament"
            htmString = htmString & "</div>"
            htmString = htmString & "</h4>"

            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Appearances</div>"
            htmString = htmString & CStr(.TeamFourthTournAppear) & "<br /><br>"
            htmString = htmString & "<div class='ui black horizontal labelcolor small label'>Championships</div>"
            htmString = htmString & CStr(.TeamFourthTournChamps) & "<br />"

            htmString = htmString & "</div>"
            htmString = htmString & "</div>"

            webui.html("#othertourney", htmString & "", False)

        End With

        'populate rival and award drop downs
        webui.html("#ddselectrival", getTeams, False)
        ' Both menus are filled after the With block. The rival menu's container exists by now
        ' because #editrivals was written above; the award menu's values are decoded by
        ' loadShowAward.
        webui.html("#ddselectaward", getAwards, False)

    End Sub

    ''' <summary>
    ''' Nothing is released when the page closes, because this class holds only the two string
    ''' fields.
    ''' </summary>
    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    ''' <summary>
    ''' cancel is never set, so this page never blocks leaving it.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' The page always uses the same background image, whatever team is loaded.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the rival menu items: a -NONE- entry with value 0 first, then every team outside the
    ''' loaded team's conference, sorted by school name. Each item's data-value is a team id.
    ''' Because the loaded team shares its own conference, it never appears as a choice.
    ''' </summary>
    Private Function getTeams()
        'assumes league is already loaded, returns team name and id for each team not in current conference

        Dim sHTML As New StringBuilder
        Dim i As Integer
        Dim j As Integer
        ' The two arrays are parallel: slot k holds a school name and its team id. Filling starts
        ' at slot 1 and slot 0 stays unused, so they hold up to 363 teams.
        Dim sTeams(363) As String
        Dim iIDs(363) As Integer
        Dim lTeamCount As Integer = TeamList.Count()

        'reuse
        Dim s As String
        Dim t As Integer
        Dim index As Integer = 0
        Dim sTemp As String

        'create list of team school names excluding the current conference and sort (using bubble sort)
        For i = 1 To lTeamCount
            ' The conference test excludes every team in the loaded team's conference. index
            ' counts the kept teams; when none are kept it stays 0, both loops are skipped, and
            ' only -NONE- is returned.
            If TeamList.Item(i).ConferenceID <> TeamList.Item(League.TeamLoaded).ConferenceID Then
                index = index + 1
                sTeams(index) = TeamList.Item(i).GetSchoolName()
                iIDs(index) = TeamList.Item(i).TeamID
            End If
        Next i

        'Sort the strings in ascending order.
        For i = 1 To index
            ' Bubble sort. Each pass moves the largest remaining name to the end. Example: Utah,
            ' Akron, Iowa becomes Akron, Utah, Iowa after the first comparison and Akron, Iowa,
            ' Utah after the second, so one pass sorts this list.
            For j = 1 To index - 1
                ' The > comparison orders names by the project's Option Compare setting. Equal
                ' names are not swapped, so their order is kept.
                If sTeams(j) > sTeams(j + 1) Then
                    s = sTeams(j)
                    sTeams(j) = sTeams(j + 1)
                    sTeams(j + 1) = s

                    ' The id is swapped together with its name so that slot k still pairs a school
                    ' with its own team id after sorting.
                    t = iIDs(j)
                    iIDs(j) = iIDs(j + 1)
                    iIDs(j + 1) = t
                End If
            Next j
        Next i

        'add team info to return object
        sHTML.Append("<div Class='item' data-value='" & CStr(0) & "'>-NONE-</div>")
        ' The value 0 for -NONE- is what loadEditRival reads as "remove rival"; every other value
        ' is a real team id.
        For i = 1 To index
            sTemp = sTeams(i) & " "
            ' The logo is looked up through the sorted id rather than the loop index, because
            ' sorting has moved the ids away from their TeamList positions.
            sHTML.Append("<div Class='item' data-value='" & CStr(iIDs(i)) & "'><image src='disk://graphics/logos/" & TeamList.Item(iIDs(i)).GetLogoPath() & "'> " & sTemp & "</div>")
        Next i

        Return sHTML.ToString


    End Function
    ''' <summary>
    ''' Returns the award menu. Values 1 to 4 are the four named tournaments, 5 to 23 are league
    ''' tournaments 1 to 19, 24 is the conference title, and 25 to 38 are individual awards.
    ''' loadShowAward decodes these exact numbers, so both functions must change together.
    ''' </summary>
    Private Function getAwards()

        Dim i As Integer
        Dim sHTML As New StringBuilder

        'main tourney
        sHTML.Append("<div Class='item' data-value='1'>" & League.GetMainTourn & " Champions</div>")
        'other tourneys
        sHTML.Append("<div Class='item' data-value='2'>" & League.GetSecondTourn & " Champions</div>")
        sHTML.Append("<div Class='item' data-value='3'>" & League.GetThirdTourn & " Champions</div>")
        sHTML.Append("<div Class='item' data-value='4'>" & League.GetFourthTourn & " Champions</div>")
        ' Tournament i gets value i + 4, so tournament 1 is value 5 and tournament 19 is value 23;
        ' loadShowAward subtracts 4 to recover the tournament id.
        For i = 1 To 19
            sHTML.Append("<div Class='item' data-value='" & CStr(i + 4) & "'>" & League.GetTournName(i) & " Champions</div>")
        Next i

        'conf champ
        sHTML.Append("<div Class='item' data-value='24'>Conference Champions</div>")

        'major awards
        sHTML.Append("<div Class='item' data-value='25'>Norton Award</div>")
        sHTML.Append("<div Class='item' data-value='26'>Most Outstanding Player</div>")
        sHTML.Append("<div Class='item' data-value='27'>WS Player of the Year</div>")
        sHTML.Append("<div Class='item' data-value='28'>WS Defensive Player of the Year</div>")
        sHTML.Append("<div Class='item' data-value='29'>WS Freshman of the Year</div>")
        sHTML.Append("<div Class='item' data-value='30'>WS Coach of the Year</div>")
        sHTML.Append("<div Class='item' data-value='31'>1st Team All-American</div>")
        sHTML.Append("<div Class='item' data-value='32'>2nd Team All-American</div>")

        'conference awards
        sHTML.Append("<div Class='item' data-value='33'>Conference Player of the Year</div>")
        sHTML.Append("<div Class='item' data-value='34'>Conference Defensive Player of the Year</div>")
        sHTML.Append("<div Class='item' data-value='35'>Conference Freshman of the Year</div>")
        sHTML.Append("<div Class='item' data-value='36'>Conference Coach of the Year</div>")
        sHTML.Append("<div Class='item' data-value='37'>1st Team All-Conference</div>")
        sHTML.Append("<div Class='item' data-value='38'>2nd Team All-Conference</div>")

        Return sHTML.ToString


    End Function
    ''' <summary>
    ''' Returns the color and current rival id to the page in a dictionary. The color falls back to
    ''' the loaded team's primary color when sColor is empty.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object)
        Dim result As New Dictionary(Of String, Object)

        'if a new form or team is loading then reset to prime color
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' "color" is an HTML color string, and "ncrival" is a team id where 0 means no rival.
        result.Add("color", sColor)
        result.Add("ncrival", TeamList.Item(League.TeamLoaded).NCRival)
        Return result
    End Function

    ''' <summary>
    ''' Fills #editactions with input rows prefilled from the loaded team, then selects the team's
    ''' state in the state dropdown. loadAcceptEditTeam saves what the user enters.
    ''' </summary>
    Public Function loadEditTeam(webui As WebUI, jsonObj As Object)
        'build state dropdown
        Dim htmString As String
        Dim i As Integer

        htmString = "<div class='ui selection inverted dropdown' id='stateselect'>"
        htmString = htmString & "<input type='hidden' name='selectedstate'>"
        htmString = htmString & "<i class='dropdown icon'></i>"
        htmString = htmString & "<div class='default text'>Choose State</div>"
        htmString = htmString & "<div id='ddselectstate' class='menu'>"
        ' The state menu has 50 entries from GetStateByNumber(1) to GetStateByNumber(50) plus DC,
        ' 51 in all. Each entry's value and text are the same string.
        For i = 1 To 50
            htmString = htmString & "<div class='item' data-value='" & GetStateByNumber(i) & "'>" & GetStateByNumber(i) & "</div>"
        Next
        ' DC is added after the 50 states.
        htmString = htmString & "<div class='item' data-value='DC'>DC</div>"
        htmString = htmString & "</div>"
        htmString = htmString & "</div>"

        With TeamList.Item(League.TeamLoaded)
            ' Only this first row is written with False as the last argument, and the later rows
            ' pass True. Keep it first so that all seven rows end up in #editactions.
            webui.html("#editactions", "<div class='ui left labeled input'><label for='school' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fas fa-school'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>School Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(.GetSchoolName) & "' id='txtschool' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", False)
            ' Text values are HTML-encoded because they sit inside a single-quoted value
            ' attribute. System.Net.WebUtility.HtmlEncode turns an apostrophe into &#39;, so a
            ' name containing one does not end the attribute early.
            webui.html("#editactions", "<div class='ui left labeled input'><label for='mascot' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fas fa-basketball-hoop'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>Mascot Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(.GetMascotName) & "' id='txtmascot' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", True)
            webui.html("#editactions", "<div class='ui left labeled input'><label for='abrv' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fad fa-code'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>Abbreviation</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(.GetTeamAbbrev) & "' id='txtabrv' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", True)
            webui.html("#editactions", "<div class='ui left labeled input'><label for='city' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fas fa-city'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>City Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(.GetCityName) & "' id='txtcity' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", True)
            ' The state row embeds the dropdown built above instead of a text box. Its selection
            ' is set afterwards by the vbUpdateState call.
            webui.html("#editactions", "<div class='ui left labeled input'><label for='state' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fas fa-map-marker-alt'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>State</div>" & htmString & "</div><br /><br />", True)
            webui.html("#editactions", "<div class='ui left labeled input'><label for='arena' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fas fa-ring'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>Arena Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(.GetArena) & "' id='txtarena' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", True)
            ' Capacity is written with CStr and no encoding, because it is a number.
            webui.html("#editactions", "<div class='ui left labeled input'><label for='capacity' class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><i class='fad fa-users'></i></label><div class='ui basic inverted label' style='border-width:0; margin-left:-3px; width:120px'>Arena Capacity</div><input type='text' value='" & CStr(.Capacity) & "' id='txtcapacity' style='background-color:#333333; color:white; margin-left:-3px'></div><br /><br />", True)
        End With

        ' This runs after the rows have been written, so the state dropdown already exists when
        ' the page script is asked to select the team's stored state.
        g_webUI.executeJavaScript("vbUpdateState('" & TeamList.Item(League.TeamLoaded).GetState() & "')")

        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user pick a new logo file, stores only its file name on the loaded team, and
    ''' reloads the page so every place that shows the logo is redrawn.
    ''' </summary>
    Public Function loadChangeLogo(webui As WebUI, jsonObj As Object)
        Dim strJSName As String = ""

        ' The picker is a Windows Forms dialog, so it is shown from inside webui.runOnUIThread on
        ' the UI thread. strJSName is captured by the lambda.
        webui.runOnUIThread(
                Sub()
                    Dim openFileDlg As New OpenFileDialog()
                    openFileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\logos\"
                    openFileDlg.Title = "Available Files"
                    openFileDlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                    ' Cancel leaves the team's logo unchanged and skips the reload.
                    If openFileDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
                    ' SafeFileName holds the file name only, without its folder. A file picked
                    ' from another folder is therefore stored by name alone and shown from the
                    ' logos folder.
                    strJSName = openFileDlg.SafeFileName

                    TeamList.Item(League.TeamLoaded).SetLogoPath(strJSName)
                    ' Reloading runs OnLoadEnd again, which redraws the logo from the new path.
                    webui.GoToPage("html/teaminfo.html", True)

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Same flow as loadChangeLogo, but for the court image in the courts folder.
    ''' </summary>
    Public Function loadChangeCourt(webui As WebUI, jsonObj As Object)
        Dim strJSName As String = ""

        webui.runOnUIThread(
                Sub()
                    Dim openFileDlg As New OpenFileDialog()
                    openFileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\courts\"
                    openFileDlg.Title = "Available Files"
                    openFileDlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                    If openFileDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
                    strJSName = openFileDlg.SafeFileName

                    TeamList.Item(League.TeamLoaded).SetCourtPath(strJSName)

                    ' Only the court image is redrawn, and at a smaller size than OnLoadEnd uses,
                    ' until the page is next loaded.
                    webui.html("#imgteamcourt", "<img src='disk://graphics/courts/" & TeamList.Item(League.TeamLoaded).GetCourtPath() & "' style='width:160px; height:100px'>", False)
                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Same file-picking flow for the home jersey, in the jerseys folder. After saving, only the
    ''' large home view is redrawn.
    ''' </summary>
    Public Function loadChangeHomeJ(webui As WebUI, jsonObj As Object)
        Dim strJSName As String = ""

        webui.runOnUIThread(
                Sub()
                    Dim openFileDlg As New OpenFileDialog()
                    openFileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\jerseys\"
                    openFileDlg.Title = "Available Files"
                    openFileDlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                    If openFileDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
                    strJSName = openFileDlg.SafeFileName

                    TeamList.Item(League.TeamLoaded).SetHomeJerseyPath(strJSName)
                    ' UpdateHome rewrites only #imghomej; the small #imghomejF view keeps the old
                    ' jersey until the page is reloaded.
                    Me.UpdateHome()
                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Away jersey version of the same flow; UpdateAway redraws only #imgawayj.
    ''' </summary>
    Public Function loadChangeAwayJ(webui As WebUI, jsonObj As Object)
        Dim strJSName As String = ""

        webui.runOnUIThread(
                Sub()
                    Dim openFileDlg As New OpenFileDialog()
                    openFileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\jerseys\"
                    openFileDlg.Title = "Available Files"
                    openFileDlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                    If openFileDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
                    strJSName = openFileDlg.SafeFileName

                    TeamList.Item(League.TeamLoaded).SetAwayJerseyPath(strJSName)
                    Me.UpdateAway()
                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Alternate jersey version of the same flow; UpdateAlternate redraws only #imgalt1j.
    ''' </summary>
    Public Function loadChangeAlt1J(webui As WebUI, jsonObj As Object)
        Dim strJSName As String = ""

        webui.runOnUIThread(
                Sub()
                    Dim openFileDlg As New OpenFileDialog()
                    openFileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\jerseys\"
                    openFileDlg.Title = "Available Files"
                    openFileDlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                    If openFileDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
                    strJSName = openFileDlg.SafeFileName

                    TeamList.Item(League.TeamLoaded).SetAlternateJerseyPath(strJSName)
                    Me.UpdateAlternate()
                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a color picker preset to the home number color, and on OK stores the new color,
    ''' updates the swatch and redraws the home kit.
    ''' </summary>
    Public Function loadEditHomeNumber(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    ' Using disposes the dialog when the block ends, whether or not OK was chosen.
                    Using colorDialog As New ColorDialog
                        ' The stored OLE integer is turned back into a Color so the dialog opens
                        ' on the current value.
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorHome)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            ' The color is stored back as an OLE integer, the same form the rest
                            ' of the class reads with FromOle.
                            TeamList.Item(League.TeamLoaded).NumberColorHome = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorHome))
                            ' The swatch is built from the value just stored, so it shows the
                            ' color exactly as it will be read next time.
                            webui.html("#homenumber", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateHome()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Away number color, handled like the home number color; it redraws the away kit.
    ''' </summary>
    Public Function loadEditAwayNumber(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorAway)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).NumberColorAway = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorAway))
                            webui.html("#awaynumber", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateAway()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Alternate number color; it updates #alt1number and redraws the alternate kit. The #altnumber
    ''' swatch is refreshed only when the page is reloaded.
    ''' </summary>
    Public Function loadEditAlt1Number(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorAlternate)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).NumberColorAlternate = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).NumberColorAlternate))
                            webui.html("#alt1number", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateAlternate()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Home outline color; it updates #homenumberoutline and redraws the home kit so the number
    ''' stroke matches.
    ''' </summary>
    Public Function loadEditHomeOutline(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorHome)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).OutlineColorHome = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorHome))
                            webui.html("#homenumberoutline", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateHome()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Away outline color; it updates #awaynumberoutline and redraws the away kit.
    ''' </summary>
    Public Function loadEditAwayOutline(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorAway)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).OutlineColorAway = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorAway))
                            webui.html("#awaynumberoutline", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateAway()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Alternate outline color; it updates #alt1numberoutline and redraws the alternate kit.
    ''' </summary>
    Public Function loadEditAlt1Outline(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorAlternate)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).OutlineColorAlternate = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).OutlineColorAlternate))
                            webui.html("#alt1numberoutline", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                            Me.UpdateAlternate()
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' The primary color feeds sColor and the #primecolor swatch in OnLoadEnd, so the whole page is
    ''' reloaded instead of one fragment being patched.
    ''' </summary>
    Public Function loadEditPrimeColor(webui As WebUI, jsonObj As Object)
        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).PrimeColor = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            webui.GoToPage("html/teaminfo.html", True)
                        End If
                    End Using
                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' The secondary color is used only by its own swatch, so just #secondcolor is redrawn.
    ''' </summary>
    Public Function loadEditSecondColor(webui As WebUI, jsonObj As Object)
        Dim strJSName As String

        webui.runOnUIThread(
                Sub()
                    Using colorDialog As New ColorDialog
                        colorDialog.Color = System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).SecondColor)
                        If colorDialog.ShowDialog() = DialogResult.OK Then
                            TeamList.Item(League.TeamLoaded).SecondColor = System.Drawing.ColorTranslator.ToOle(colorDialog.Color)
                            strJSName = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).SecondColor))
                            webui.html("#secondcolor", "<div class='ui massive circular label' style='background-color:" & strJSName & "'></div>", False)
                        End If
                    End Using

                End Sub
            )

        Return Nothing
    End Function
    ''' <summary>
    ''' Shows the award chosen in the dropdown. It sets the trophy image, writes the count and
    ''' label, and returns table header and body rows listing past wins. Options up to 24 read the
    ''' Champions table by tournament id; higher options read the Awards table by award name.
    ''' </summary>
    Public Function loadShowAward(webui As WebUI, jsonObj As Object)
        Dim sHTML As New StringBuilder
        Dim i As Integer
        Dim teamDataList As New List(Of Dictionary(Of String, Object))
        Dim s As String
        Dim iConf As Integer
        Dim count As Integer
        Dim iTournID As Integer

        ' "option" is the data-value from the award menu built by getAwards, in the range 1 to 38.
        i = HelperLib.getValueFromJSDataObject(jsonObj, "option", Nothing)
        iConf = TeamList.Item(League.TeamLoaded).ConferenceID

        'based on op selected get the data
        'main tourney
        If i <= 24 Then
            ' The four named tournaments map to tournament ids 90 to 93, and their display names
            ' come from League.
            If i = 1 Then
                iTournID = 90
                s = League.GetMainTourn
            ElseIf i = 2 Then
                iTournID = 91
                s = League.GetSecondTourn
            ElseIf i = 3 Then
                iTournID = 92
                s = League.GetThirdTourn
            ElseIf i = 4 Then
                iTournID = 93
                s = League.GetFourthTourn
            ElseIf i < 24 Then
                iTournID = i - 4
                s = League.GetTournName(iTournID)
            Else
                ' Option 24 is the team's own conference tournament, with id 19 plus the
                ' conference id. For conference 3 that is 22, and subtracting 19 again finds the
                ' conference whose abbreviation names the title.
                iTournID = 19 + TeamList.Item(League.TeamLoaded).ConferenceID
                s = ConferenceList.Item(iTournID - 19).GetConfAbbrev
            End If

            If i < 24 Then
                ' Tournament trophies are numbered from option − 1: option 1 uses champ0.png and
                ' option 5 uses champ4.png.
                sAwardFile = "disk://graphics/trophies/champ" & CStr(i - 1) & ".png"
            Else
                ' A conference can have its own trophy image named after its abbreviation. The
                ' check uses the file under app/disk/graphics/trophies, and confchamp.png is used
                ' when no such file exists.
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/trophies/" & s & ".png") Then
                    sAwardFile = "disk://graphics/trophies/" & s & ".png"
                Else
                    sAwardFile = "disk://graphics/trophies/" & "confchamp.png"
                End If
            End If

            webui.html("#imgtrophy", "<img src='" & sAwardFile & "' style='max-width:160px; max-height:160px'>", False)
            ' The heading reuses s, so it shows the tournament or conference name chosen above.
            sHTML.Append("<thead><tr><th>" & s & " Tournament Champions</th></tr></thead>")
            sHTML.Append("<tbody>")

            'update award count - win count supercedes champ
            count = 0

            ' League tournaments (1 to 19), the named tournaments (90 to 93) and a conference's own
            ' tournament (20 and up) each match one TournID exactly.
            teamDataList = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where ChampID = " & CStr(League.TeamLoaded) & " AND TournID = " & CStr(iTournID) & " ORDER BY SeasonID Desc")
            ' Each Champions row adds one to the count and one table line showing ChampSchool and
            ' SeasonID, newest season first, as the query orders them.
            For Each data As Dictionary(Of String, Object) In teamDataList
                count = count + 1
                sHTML.Append("<tr><td>" & data("ChampSchool") & " (" & data("SeasonID") & ")</td></tr>")
            Next

            ' For these ids the count shown comes from the team's stored totals rather than the
            ' number of rows listed.
            If iTournID = 90 Then
                count = TeamList.Item(League.TeamLoaded).TeamChampionships
            ElseIf iTournID = 91 Then
                count = TeamList.Item(League.TeamLoaded).TeamSecondTournChamps
            ElseIf iTournID = 92 Then
                count = TeamList.Item(League.TeamLoaded).TeamThirdTournChamps
            ElseIf iTournID = 93 Then
                count = TeamList.Item(League.TeamLoaded).TeamFourthTournChamps
            ElseIf iTournID = 28 Then
                count = TeamList.Item(League.TeamLoaded).TeamConfChamp
            End If

            ' #awardlabel reads "Wins" for tournament titles and "Winners" for individual awards.
            webui.html("#awardcount", CStr(count) & "", False)
            webui.html("#awardlabel", "Wins", False)
        Else 'all other awards

            ' Each individual award sets the exact AwardName text the Awards query matches and a
            ' trophy image. Changing one of these strings changes which stored rows are found.
            If i = 25 Then
                s = "Norton Award"
                sAwardFile = "disk://graphics/trophies/award_norton.png"
            ElseIf i = 26 Then
                s = League.GetMainTourn & " Tournament Most Outstanding Player"
                sAwardFile = "disk://graphics/trophies/award_mop.png"
            ElseIf i = 27 Then
                s = "WS Player of the Year"
                sAwardFile = "disk://graphics/trophies/award_poy.png"
            ElseIf i = 28 Then
                s = "WS Defensive Player of the Year"
                sAwardFile = "disk://graphics/trophies/award_dpoy.png"
            ElseIf i = 29 Then
                s = "WS Freshman of the Year"
                sAwardFile = "disk://graphics/trophies/award_foy.png"
            ElseIf i = 30 Then
                s = "WS Coach of the Year Award"
                sAwardFile = "disk://graphics/trophies/award_coy.png"
            ElseIf i = 31 Then
                s = "All-American 1st Team"
                sAwardFile = "disk://graphics/trophies/award_allamer1.png"
            ElseIf i = 32 Then
                s = "All-American 2nd Team"
                sAwardFile = "disk://graphics/trophies/award_allamer2.png"
            ElseIf i = 33 Then
                ' Conference awards put the loaded team's conference abbreviation in front, so the
                ' stored award name must carry the same prefix.
                s = ConferenceList.Item(iConf).GetConfAbbrev & " Player of the Year"
                sAwardFile = "disk://graphics/trophies/award_cpoy.png"
            ElseIf i = 34 Then
                s = ConferenceList.Item(iConf).GetConfAbbrev & " Defensive Player of the Year"
                sAwardFile = "disk://graphics/trophies/award_cdpoy.png"
            ElseIf i = 35 Then
                s = ConferenceList.Item(iConf).GetConfAbbrev & " Freshman of the Year"
                sAwardFile = "disk://graphics/trophies/award_cfoy.png"
            ElseIf i = 36 Then
                s = ConferenceList.Item(iConf).GetConfAbbrev & " Coach of the Year"
                sAwardFile = "disk://graphics/trophies/award_ccoy.png"
            ElseIf i = 37 Then
                s = ConferenceList.Item(iConf).GetConfAbbrev & " All-Conference 1st Team"
                sAwardFile = "disk://graphics/trophies/award_allconf1.png"
            ElseIf i = 38 Then
                s = ConferenceList.Item(iConf).GetConfAbbrev & " All-Conference 2nd Team"
                sAwardFile = "disk://graphics/trophies/award_allconf2.png"
            End If

            webui.html("#imgtrophy", "<img src='" & sAwardFile & "' style='max-width:160px; max-height:184px'>", False)
            sHTML.Append("<thead><tr><th>" & s & " Winners</th></tr></thead>")
            sHTML.Append("<tbody>")

            count = 0
            ' The award name is put straight into the SQL text, with each apostrophe doubled so
            ' that a name containing one still forms a valid string literal.
            teamDataList = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where AwardName = '" & Replace(s, "'", "''") & "' AND TeamID = " & CStr(League.TeamLoaded) & " ORDER BY Season Desc")
            For Each data As Dictionary(Of String, Object) In teamDataList
                count = count + 1
                sHTML.Append("<tr><td>" & data("PlayerName") & " (" & data("Season") & ")</td></tr>")
            Next

            ' The count is the number of matching Awards rows, one per winner listed.
            webui.html("#awardcount", CStr(count) & "", False)
            webui.html("#awardlabel", "Winners", False)
        End If

        sHTML.Append("</tbody>")
        Return sHTML.ToString
    End Function
    ''' <summary>
    ''' Sets or clears the loaded team's non-conference rival and keeps the link two-way: both teams
    ''' always point at each other. Any old partner of either team is cleared first so that no third
    ''' team keeps a link to one of them.
    ''' </summary>
    Public Function loadEditRival(webui As WebUI, jsonObj As Object)
        Dim sHTML As New StringBuilder
        Dim t As Integer

        t = HelperLib.getValueFromJSDataObject(jsonObj, "rival", Nothing)

        ' A value of 0 comes from the -NONE- menu item and means remove the rival.
        If t > 0 Then
            'delete any existing rivals
            If TeamList.Item(t).NCRival > 0 Then
                TeamList.Item(TeamList.Item(t).NCRival).NCRival = 0
            End If

            ' If the chosen team is already the rival, it is cleared here and set again just
            ' below, so reselecting the same rival leaves the pair unchanged.
            If TeamList.Item(League.TeamLoaded).NCRival > 0 Then
                TeamList.Item(TeamList.Item(League.TeamLoaded).NCRival).NCRival = 0
            End If

            ' Both sides are set last, after any old links are cleared, so clearing cannot wipe
            ' the new pair.
            TeamList.Item(League.TeamLoaded).NCRival = t
            TeamList.Item(t).NCRival = League.TeamLoaded
        Else
            'remove rival
            If TeamList.Item(League.TeamLoaded).NCRival > 0 Then
                TeamList.Item(TeamList.Item(League.TeamLoaded).NCRival).NCRival = 0
            End If

            TeamList.Item(League.TeamLoaded).NCRival = 0
        End If

        ' The reload runs OnLoadEnd again, which redraws the rival line and the rival menu.
        webui.GoToPage("html/teaminfo.html", True)
        Return Nothing
    End Function
    ''' <summary>
    ''' Saves the edit form. s1 is the school name, s2 the mascot, s3 the abbreviation, s4 the city,
    ''' s5 the arena, s6 the state and i1 the capacity. The page is then reloaded so every fragment
    ''' shows the new values.
    ''' </summary>
    Public Function loadAcceptEditTeam(webui As WebUI, jsonObj As Object)
        Dim sTemp1, sTemp2, sTemp3, sTemp4, sTemp5, sTemp6, sTemp7 As String

        sTemp1 = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        sTemp2 = HelperLib.getValueFromJSDataObject(jsonObj, "s2", Nothing)
        sTemp3 = HelperLib.getValueFromJSDataObject(jsonObj, "s3", Nothing)
        sTemp4 = HelperLib.getValueFromJSDataObject(jsonObj, "s4", Nothing)
        sTemp5 = HelperLib.getValueFromJSDataObject(jsonObj, "s5", Nothing)
        sTemp6 = HelperLib.getValueFromJSDataObject(jsonObj, "s6", Nothing)
        sTemp7 = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        With TeamList.Item(League.TeamLoaded)
            ' The text values are stored as received, with no trimming or empty check in this
            ' method.
            .SetSchoolName(sTemp1)
            .SetMascotName(sTemp2)
            .SetCityName(sTemp4)
            .SetTeamAbbrev(sTemp3)
            .SetArena(sTemp5)
            .SetState(sTemp6)
            ' Capacity is set last, and only from a number; an empty or other entry keeps the
            ' old capacity. A decimal value is rounded.
            If IsNumeric(sTemp7) Then .Capacity = CInt(sTemp7)
        End With

        webui.GoToPage("html/teaminfo.html", True)
        Return Nothing
    End Function


    ''' <summary>
    ''' Redraws only the large home jersey view from the stored colors and file. It writes through
    ''' g_webUI rather than a passed WebUI, so callers need no WebUI argument.
    ''' </summary>
    Private Sub UpdateHome()
        'home jersey
        With TeamList.Item(League.TeamLoaded)
            Dim htmString As String
            Dim prime As String
            Dim outline As String
            Dim sFile As String

            htmString = ""

            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorHome))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorHome))

            ' A missing jersey file leaves an empty image, matching OnLoadEnd.
            If fileExists(League.GetJerseyPath & .GetHomeJerseyPath) = True Then
                sFile = "disk://graphics/jerseys/" & .GetHomeJerseyPath()

                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & sFile & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                g_webUI.html("#imghomej", htmString & "", False)
            Else
                g_webUI.html("#imghomej", "<img src=''>", False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Away kit version of UpdateHome, writing #imgawayj.
    ''' </summary>
    Private Sub UpdateAway()
        'away jersey
        With TeamList.Item(League.TeamLoaded)
            Dim htmString As String
            Dim prime As String
            Dim outline As String
            Dim sFile As String

            htmString = ""
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorAway))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorAway))

            If fileExists(League.GetJerseyPath & .GetAwayJerseyPath) = True Then
                sFile = "disk://graphics/jerseys/" & .GetAwayJerseyPath()

                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & sFile & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                g_webUI.html("#imgawayj", htmString & "", False)
            Else
                g_webUI.html("#imgawayj", "<img src=''>", False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Alternate kit version of UpdateHome, writing #imgalt1j.
    ''' </summary>
    Private Sub UpdateAlternate()
        'alt1 jersey
        With TeamList.Item(League.TeamLoaded)
            Dim htmString As String
            Dim prime As String
            Dim outline As String
            Dim sFile As String

            htmString = ""
            prime = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.NumberColorAlternate))
            outline = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.OutlineColorAlternate))

            If fileExists(League.GetJerseyPath & .GetAlternateJerseyPath) = True Then
                sFile = "disk://graphics/jerseys/" & .GetAlternateJerseyPath()

                htmString = htmString & "<div class='jerseypic' style='position:absolute'>"
                htmString = htmString & "<div class='gamemodelparent'>"
                htmString = htmString & "<div class='gamemodelPhoto'>"
                htmString = htmString & "<image src='app://html/images/gamescreen2d/model.png'>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='gamemodelJersey'>"
                htmString = htmString & "<image src='" & sFile & "'>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                htmString = htmString & "<div class='centerednumber'>"
                htmString = htmString & "<label style='font-family:League Spartan; font-size:50px; -webkit-text-stroke:1px " & outline & "; color:" & prime & "'>23</label>"
                htmString = htmString & "</div>"
                htmString = htmString & "</div>"
                g_webUI.html("#imgalt1j", htmString & "", False)
            Else
                g_webUI.html("#imgalt1j", "<img src=''>", False)
            End If
        End With
    End Sub

End Class
