' Drives the transfer recruiting page for the acting team. OnLoadEnd works out which team is
' acting, fills the budget, scholarship and remaining-slot labels, and builds the ID array that
' maps each TransferList index to a player ID. The page calls the load* functions with a
' JavaScript data object. loadShowTransfers renders the filtered table and loadShowPlayer fills
' the detail pane and reports which actions are allowed. The scout, contact, media kit, campaign
' and offer handlers spend budget or scholarships and record the choice in the team's
' transfer-contact slots 1 to 30. Every handler reads iTeam, ID and the counters set in OnLoadEnd,
' so OnLoadEnd must run before any of them.
Imports System.Text

Public Class recruittransfers
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Player ID of the transfer last picked on the page; each handler overwrites it from the
    ''' iTransfer value before using it.
    ''' </summary>
    Dim iPlayerChosen As Integer
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Maps a TransferList index (1 to 1500) to that transfer's player ID, so table rows and
    ''' TransferList share one index; rebuilt in OnLoadEnd and read by loadShowTransfers, and index
    ''' 0 is never written.
    ''' </summary>
    Dim ID(1500) As Integer
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Team acting on this page, or 0 when no user is loaded; the slot, budget and scholarship
    ''' handlers all index TeamList with it.
    ''' </summary>
    Dim iTeam As Integer
    Dim bAdvance As Boolean
    ''' <summary>
    ''' Remaining scout, contact, media kit and campaign slots, computed in OnLoadEnd from the first
    ''' empty slot of each block and decremented by the matching handler, so the labels refresh
    ''' without rescanning the slots.
    ''' </summary>
    Dim iScouts As Integer
    Dim iContacts As Integer
    Dim iMediaKits As Integer
    Dim iCampaigns As Integer

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Turns on card ordering, which loadShowTransfers and loadUpdateTransferCardOrder fill
        ' through CardOrder; the previous form name is saved in sLastForm before this page claims
        ' sActiveForm.
        UseCardOrder = True
        sLastForm = sActiveForm
        sActiveForm = "Transfers"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sHTML As String
        Dim sColor As String
        Dim i As Integer
        Dim sSession As String

        bAdvance = True
        ' With no user loaded the page works in league view (iTeam 0); otherwise the coach's own
        ' team wins and League.TeamLoaded is used only when the coach has no team.
        If UserLoaded = 0 Then
            iTeam = 0
        Else
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                iTeam = CoachList.Item(UserLoaded).TeamID
            Else
                iTeam = League.TeamLoaded
            End If
        End If

        ' Only these ten GameDate values map to a session label; on any other date sSession stays
        ' unassigned and the title concatenations below add nothing for it.
        If League.GameDate = 22 Then
            sSession = " [Session 1 of 10]"
        ElseIf League.GameDate = 26 Then
            sSession = " [Session 2 of 10]"
        ElseIf League.GameDate = 29 Then
            sSession = " [Session 3 of 10]"
        ElseIf League.GameDate = 33 Then
            sSession = " [Session 4 of 10]"
        ElseIf League.GameDate = 36 Then
            sSession = " [Session 5 of 10]"
        ElseIf League.GameDate = 40 Then
            sSession = " [Session 6 of 10]"
        ElseIf League.GameDate = 43 Then
            sSession = " [Session 7 of 10]"
        ElseIf League.GameDate = 47 Then
            sSession = " [Session 8 of 10]"
        ElseIf League.GameDate = 50 Then
            sSession = " [Session 9 of 10]"
        ElseIf League.GameDate = 53 Then
            sSession = " [Session 10 of 10]"
        End If

        ' Reset to 0 so that a league view, or a block whose slots are all taken, leaves 0
        ' remaining.
        iScouts = 0
        iContacts = 0
        iMediaKits = 0
        iCampaigns = 0
        If iTeam > 0 Then
            ' PrimeColor is stored as an OLE colour value and converted to an HTML colour string
            ' for the label style.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
            sHTML = "<div class='ui huge label' style='background-color:" & sColor & "; color:white;margin-top:3px'>" & UCase(TeamList.Item(iTeam).GetSchoolName & " " _
        & TeamList.Item(iTeam).GetMascotName) & "</div>"
            If League.UseTransferPortal Then
                webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath & "> Transfer Portal " + sSession)
            Else
                webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath & "> Recruiting Transfers " + sSession)
            End If

            webui.html("#labScout", "0")
            webui.html("#labContact", "0")
            webui.html("#labMediaKit", "0")
            webui.html("#labCampaign", "0")
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"))
            webui.html("#labScholarships", TeamList.Item(iTeam).ScholarshipsAvail)

            ' Slots 1 to 20 hold scouted player IDs and fill in order, so the first empty slot i
            ' leaves 21 - i free: with slots 1 to 3 taken, slot 4 is empty and 17 scouts remain.
            ' Setting i to the upper bound ends the loop after this pass. If all 20 are taken,
            ' iScouts stays 0.
            For i = 1 To 20
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    iScouts = 21 - i
                    webui.html("#labScout", iScouts)
                    i = 20
                End If
            Next i

            ' Same count for contact slots 21 to 25: if slot 23 is the first empty one, 26 - 23 =
            ' 3 contacts remain.
            For i = 21 To 25
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    iContacts = 26 - i
                    webui.html("#labContact", iContacts)
                    i = 25
                End If
            Next i

            ' Media kit slots 26 to 28: an empty slot 26 gives 29 - 26 = 3, meaning none used.
            For i = 26 To 28
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    iMediaKits = 29 - i
                    webui.html("#labMediaKit", iMediaKits)
                    i = 28
                End If
            Next i

            ' Campaign slots 29 and 30: if only slot 30 is empty, 31 - 30 = 1 campaign remains.
            For i = 29 To 30
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    iCampaigns = 31 - i
                    webui.html("#labCampaign", iCampaigns)
                    i = 30
                End If
            Next i

        Else
            ' League view with no team: the league logo replaces the team logo, and the budget and
            ' scholarship labels are blanked.
            sColor = ""
            If League.UseTransferPortal Then
                webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Transfer Portal " + sSession)
            Else
                webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Recruiting Transfers " + sSession)
            End If

            webui.html("#labBudget", "")
            webui.html("#labScout", "0")
            webui.html("#labContact", "0")
            webui.html("#labMediaKit", "0")
            webui.html("#labCampaign", "0")
            webui.html("#labScholarships", "")
        End If

        ' A multiplayer league labels the button as an export, matching the branch loadAdvance
        ' takes for such leagues.
        If League.IsMPLeague Then
            sHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            sHTML += "Export MP File&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            sHTML += "</button>"
        Else
            sHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            sHTML += "Advance&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            sHTML += "</button>"
        End If

        webui.html("#advbutton", sHTML)

        ' Cleared first so that indices beyond the current TransferList.Count hold 0 rather than
        ' player IDs from an earlier load.
        For i = 1 To 1500
            ID(i) = 0
        Next i

        Dim iTransferCount As Integer
        iTransferCount = TransferList.Count
        ' ID has room for indices 1 to 1500, so TransferList.Count must not exceed 1500 here.
        For i = 1 To iTransferCount
            ID(i) = TransferList.Item(i).PlayerID
        Next i

        ' Banner text follows the same portal or classic choice as the title; the league banner is
        ' used when no team is acting.
        If League.UseTransferPortal Then
            If iTeam = 0 Then
                ShowLeagueBanner(0, "Transfer Portal Recruiting")
            Else
                ShowTeamBanner(iTeam, "Transfer Portal Recruiting")
            End If
        Else
            If iTeam = 0 Then
                ShowLeagueBanner(0, "Transfer Recruiting")
            Else
                ShowTeamBanner(iTeam, "Transfer Recruiting")
            End If
        End If

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Fixed background image for this page, supplied through ICustomPageBackground.
    ''' </summary>
    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Reports isMP as Y or N depending on whether the league is multiplayer; advance is Y in both
    ''' cases. The webui and jsonObj arguments are not read.
    ''' </summary>
    Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim retDict As New Dictionary(Of String, Object)

        If League.IsMPLeague Then
            retDict.Add("isMP", "Y")
            retDict.Add("advance", "Y")
        Else
            retDict.Add("isMP", "N")
            retDict.Add("advance", "Y")
        End If

        Return retDict

    End Function

    ''' <summary>
    ''' Builds the thead and tbody HTML for the transfer table, with one row per transfer that
    ''' passes the position and class filters. It records each shown row's player ID in CardOrder at
    ''' its transfer index. It reads ID, so OnLoadEnd must have filled it first. The first column
    ''' carries the player ID and the last column flags whether this team has already acted on the
    ''' player.
    ''' </summary>
    Function loadShowTransfers(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim j As Integer
        Dim k As Integer
        Dim sss As StringBuilder = New StringBuilder
        Dim sDescription As String
        Dim sState As String
        Dim iOrderRank As Integer
        Dim isScholarshipOffer As Integer
        Dim dtbScore As New List(Of Dictionary(Of String, Object))
        Dim a As Integer
        Dim sGrade As String

        ' selectposition and selectyear come from the page; a selectyear of 0 turns the class
        ' filter off (see below).
        Dim Position As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "selectposition")
        Dim ClassYr As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "selectyear")

        ' Cleared first so CardOrder holds only the rows written in this pass.
        ClearCardOrder()

        ' The header has 31 columns. Every row variant below must emit the same 31 cells in this
        ' order: 8 identity cells, 7 per-game stats, 13 ratings FGI to ATH, then OR, INTEREST and
        ' actiondone.
        sss.Append("<thead><tr><th>pid</th><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>YR</th><th>GPA</th><th>LAST</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th><th>TOPG</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>ATH</th><th>OR</th><th>INTEREST</th><th>actiondone</th></tr></thead>")
        sss.Append("<tbody>")

        Dim iTransferCount As Integer
        iTransferCount = TransferList.Count
        For j = 1 To iTransferCount
            Dim bLoadFlag As Boolean
            bLoadFlag = True
            ' Position codes 5 and below need an exact match. Code 6 drops positions above 2, 7
            ' drops positions below 3 and position 5, 9 drops position 1 and positions above 3,
            ' and 10 drops positions below 4. Code 8 and codes above 10 apply no position filter.
            With PlayerList.Item(ID(j))
                'position specific
                If Position < 8 Then
                    If Position <= 5 Then
                        If .Position <> Position Then
                            bLoadFlag = False
                        End If
                    ElseIf Position = 6 Then
                        If .Position > 2 Then
                            bLoadFlag = False
                        End If
                    ElseIf Position = 7 Then
                        If .Position < 3 Or .Position = 5 Then
                            bLoadFlag = False
                        End If
                    End If
                ElseIf Position > 8 Then
                    If Position = 9 Then
                        If .Position > 3 Or .Position = 1 Then
                            bLoadFlag = False
                        End If
                    ElseIf Position = 10 Then
                        If .Position < 4 Then
                            bLoadFlag = False
                        End If
                    End If
                End If

                ' A nonzero ClassYr keeps only players whose Experience equals it.
                If ClassYr > 0 Then
                    If .Experience <> ClassYr Then
                        bLoadFlag = False
                    End If
                End If

            End With


            If bLoadFlag Then
                ' Interest defaults to Low with sort key 3. If iTeam is at rank k of the
                ' transfer's top ten, it becomes Top 10 (key 2), or Top 5 (key 1) when k is 5 or
                ' less. For example, rank 7 gives Top 10 with key 2. The key goes into data-sort
                ' so the column orders by interest, not label text.
                sDescription = "<div class='ui horizontal label'>Low</div>"
                isScholarshipOffer = 3
                For k = 1 To 10
                    If TransferList.Item(j).GetTopTen(k) > 0 Then
                        If TransferList.Item(j).GetTopTen(k) = iTeam Then
                            sDescription = "<div class='ui blue horizontal label'>Top 10</div>"
                            isScholarshipOffer = 2
                            If k <= 5 Then
                                sDescription = "<div class='ui orange horizontal label'>Top 5</div>"
                                isScholarshipOffer = 1
                            End If
                        End If
                    End If
                Next

                With PlayerList.Item(ID(j))
                    ' Last season's per-game averages are read from the first returned row; with
                    ' no row, the stat cells show 0.0 instead.
                    dtbScore = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason Where PlayerID = " & .UniquePID)

                    ' The scouting grade comes from GetScoutedCredits(1): 630 or more is A, 300 B,
                    ' 200 C, 100 D, and anything lower is F. iOrderRank 1 to 5 is its sort key, so
                    ' 250 credits gives C with rank 3.
                    If .GetScoutedCredits(1) >= 630 Then
                        sGrade = "A"
                        iOrderRank = 1
                    ElseIf .GetScoutedCredits(1) >= 300 Then
                        sGrade = "B"
                        iOrderRank = 2
                    ElseIf .GetScoutedCredits(1) >= 200 Then
                        sGrade = "C"
                        iOrderRank = 3
                    ElseIf .GetScoutedCredits(1) >= 100 Then
                        sGrade = "D"
                        iOrderRank = 4
                    Else
                        sGrade = "F"
                        iOrderRank = 5
                    End If

                    sState = "(" & .GetHomeState & ")"

                    ' iDone becomes 1 if the player is already in any of the team's slots or holds
                    ' this team's offer. Slots 1 to 20 store player IDs and are compared directly,
                    ' while slots 21 to 30 store TransferList indices that must be resolved to a
                    ' player ID first.
                    Dim iDone As Integer
                    iDone = 0
                    For a = 1 To 20
                        If TeamList.Item(iTeam).GetTransferContact(a) = .PlayerID Then
                            iDone = 1
                        End If
                    Next a
                    For a = 21 To 30
                        If TeamList.Item(iTeam).GetTransferContact(a) > 0 Then
                            If TransferList.Item(TeamList.Item(iTeam).GetTransferContact(a)).PlayerID = .PlayerID Then
                                iDone = 1
                            End If
                        End If
                    Next a
                    ' An offer from this team tints the row and swaps the interest label for a cap
                    ' icon, but the interest sort key stays as computed above.
                    If TransferList.Item(j).GetScholarshipOffer(iTeam) Then
                        sDescription = "<i class='graduation cap icon'></i>"
                        iDone = 1

                        ' There are eight row variants: tinted or plain, with or without a
                        ' LastSeason row, and with ratings when GetScoring(3) is above 0 or dashes
                        ' otherwise. The dashed form gives the OR column sort key 100, so unrated
                        ' players sort after grade F (key 5).
                        If dtbScore.Count > 0 Then
                            If .GetScoring(3) > 0 Then
                                sss.Append("<tr style='background-color:#E8F6FD'><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>" & Format(dtbScore(0)("MPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("PPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("APG"), "0.0") & "</td><td>" & Format(dtbScore(0)("RPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("BPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("SPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("TOPG"), "0.0") & "</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iOrderRank & ">" & sGrade & "</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            Else
                                sss.Append("<tr style='background-color:#E8F6FD'><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>" & Format(dtbScore(0)("MPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("PPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("APG"), "0.0") & "</td><td>" & Format(dtbScore(0)("RPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("BPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("SPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("TOPG"), "0.0") & "</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td data-sort=100>-</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            End If
                        Else
                            If .GetScoring(3) > 0 Then
                                sss.Append("<tr style='background-color:#E8F6FD'><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iOrderRank & ">" & sGrade & "</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            Else
                                sss.Append("<tr style='background-color:#E8F6FD'><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td data-sort=100>-</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            End If
                        End If
                    Else
                        ' Plain rows repeat the four tinted variants above without the background
                        ' colour.
                        If dtbScore.Count > 0 Then
                            If .GetScoring(3) > 0 Then
                                sss.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>" & Format(dtbScore(0)("MPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("PPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("APG"), "0.0") & "</td><td>" & Format(dtbScore(0)("RPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("BPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("SPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("TOPG"), "0.0") & "</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iOrderRank & ">" & sGrade & "</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            Else
                                sss.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>" & Format(dtbScore(0)("MPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("PPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("APG"), "0.0") & "</td><td>" & Format(dtbScore(0)("RPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("BPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("SPG"), "0.0") & "</td><td>" & Format(dtbScore(0)("TOPG"), "0.0") & "</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td data-sort=100>-</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            End If
                        Else
                            If .GetScoring(3) > 0 Then
                                sss.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iOrderRank & ">" & sGrade & "</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            Else
                                sss.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & " " & sState & "</a></td><td>" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td data-sort=" & .Experience & ">" & ConvertToYear(.Experience) & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & TeamList.Item(TransferList.Item(j).TransferFrom).GetTeamAbbrev() & "</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td>-</td><td data-sort=100>-</td><td data-sort=" & isScholarshipOffer & ">" & sDescription & "</td><td>" & iDone & "</td></tr>")
                            End If
                        End If
                    End If

                    ' Stored at the transfer's own index, so entries for filtered-out transfers
                    ' stay at their cleared value; loadUpdateTransferCardOrder can later overwrite
                    ' entries by position.
                    CardOrder(j) = ID(j)
                End With 'player
            End If 'load test
        Next j

        sss.Append("</tbody>")

        Return sss.ToString

    End Function

    ''' <summary>
    ''' Fills the detail pane for the transfer whose player ID arrives as iTransfer. It returns five
    ''' Booleans (scoutok, contactok, mediakitok, campaignok, offerok) that say which actions are
    ''' allowed. All five are False when no team is acting or no player is chosen.
    ''' </summary>
    Function loadShowPlayer(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim HasScholarshipOffer As Integer
        Dim retDict As New Dictionary(Of String, Object)
        Dim bScoutOK As Boolean
        Dim bContactOK As Boolean
        Dim bMediaOK As Boolean
        Dim bCampaignOK As Boolean
        Dim bOfferOK As Boolean

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")
        bScoutOK = False
        bContactOK = False
        bMediaOK = False
        bCampaignOK = False
        bOfferOK = False
        Dim bTop5Flag As Boolean
        Dim j As Integer
        Dim k As Integer
        Dim sTop5 As String
        Dim mpic As String
        Dim sTransferFrom As String

        If iTeam > 0 Then
            If iPlayerChosen > 0 Then
                With PlayerList.Item(iPlayerChosen)
                    sTransferFrom = ""
                    sTop5 = "<h5 style='color:#D5D6D7'>Top Choices</h5>"
                    ' Finds this player's TransferList entry and keeps its index in
                    ' HasScholarshipOffer for the offer check. Ranks 1 to 5 with a nonzero team ID
                    ' become the Top Choices list, each with a logo.
                    For j = 1 To TransferList.Count
                        If TransferList.Item(j).PlayerID = iPlayerChosen Then
                            sTransferFrom = TeamList.Item(TransferList.Item(j).TransferFrom).GetSchoolName

                            'top5 graphics
                            HasScholarshipOffer = j
                            sTop5 += "<h5 style='margin-top:-10px'>"
                            For k = 1 To 5
                                If TransferList.Item(j).GetTopTen(k) > 0 Then
                                    sTop5 += "<image src='disk://graphics/logos/" & TeamList.Item(TransferList.Item(j).GetTopTen(k)).GetLogoPath & "' height='15px' width='15px'>&nbsp;&nbsp;" & TeamList.Item(TransferList.Item(j).GetTopTen(k)).GetSchoolName & "<br>"
                                End If
                            Next k
                            sTop5 += "</h5>"
                        End If
                    Next j

                    mpic = "disk://graphics/players/" & .GetPhoto
                    webui.html("#imgplayerpic", "<img src='" & mpic & "' style='max-width:166px; max-height:121px'>")
                    ' Photos under fac/ and the default image get the generic FA jersey overlay;
                    ' any other photo clears the jersey image.
                    If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then 'format for facebook pictures
                        mpic = "disk://graphics/players/jerseys/FA.png"
                        webui.html("#imgclothespic", "<img src='" & mpic & "' style='max-width:166px; max-height:121px'>")
                    Else
                        webui.html("#imgclothespic", "<img src=''>")
                    End If
                    webui.html("#playername", .GetFirstName + " " + .GetLastName)
                    webui.html("#playerpos", ConvertFullPosition(.Position))
                    webui.html("#playerinfo", "<h5 style='color:#D5D6D7'><i class='weight icon'></i> " & .GetDisplayHeight & " - " & .Weight & " lbs" _
                                     & "<br /><i class='birthday cake icon'></i> " & .Age & " years old (" & ConvertFullYear(.Experience) & ")" _
                                     & "<br /><i class='map signs icon'></i> Transfer : " & sTransferFrom _
                                             & "<br /><i class='home icon'></i> From : " & .GetHomeTown & ", " & .GetHomeState _
                                             & "<br /><i class='user graduate icon'></i> GPA : " & Format(.GPA, "0.0") _
                                             & "<br /></h5>")
                    webui.html("#playertop5", sTop5)
                End With

                ' Scouting is allowed only if the player is not already in slots 1 to 20, the
                ' budget exceeds the 200 that loadScout charges, and slot 20 is empty. Checking
                ' slot 20 alone works because slots fill in order.
                bTop5Flag = False

                For j = 1 To 20
                    If TeamList.Item(iTeam).GetTransferContact(j) = iPlayerChosen Then
                        bTop5Flag = True
                    End If
                Next

                If Not bTop5Flag And TeamList.Item(iTeam).CurrentBudget > 200 And TeamList.Item(iTeam).GetTransferContact(20) = 0 Then
                    bScoutOK = True
                Else
                    bScoutOK = False
                End If

                ' Contact check: slots 21 to 25 hold TransferList indices, resolved to player IDs
                ' for the duplicate test. It needs a budget above 100 and slot 25 empty.
                bTop5Flag = False

                For j = 21 To 25
                    If TeamList.Item(iTeam).GetTransferContact(j) > 0 Then
                        If TransferList.Item(TeamList.Item(iTeam).GetTransferContact(j)).PlayerID = iPlayerChosen Then
                            bTop5Flag = True
                        End If
                    End If
                Next

                If Not bTop5Flag And TeamList.Item(iTeam).CurrentBudget > 100 And TeamList.Item(iTeam).GetTransferContact(25) = 0 Then
                    bContactOK = True
                Else
                    bContactOK = False
                End If

                ' Media kit check: slots 26 to 28, a budget above 500 and slot 28 empty, matching
                ' the 500 that loadMediaKit charges.
                bTop5Flag = False

                For j = 26 To 28
                    If TeamList.Item(iTeam).GetTransferContact(j) > 0 Then
                        If TransferList.Item(TeamList.Item(iTeam).GetTransferContact(j)).PlayerID = iPlayerChosen Then
                            bTop5Flag = True
                        End If
                    End If
                Next

                If Not bTop5Flag And TeamList.Item(iTeam).CurrentBudget > 500 And TeamList.Item(iTeam).GetTransferContact(28) = 0 Then
                    bMediaOK = True
                Else
                    bMediaOK = False
                End If

                ' Campaign check: slots 29 and 30, a budget above 1000 and slot 30 empty, matching
                ' the 1000 that loadCampaign charges.
                bTop5Flag = False

                For j = 29 To 30
                    If TeamList.Item(iTeam).GetTransferContact(j) > 0 Then
                        If TransferList.Item(TeamList.Item(iTeam).GetTransferContact(j)).PlayerID = iPlayerChosen Then
                            bTop5Flag = True
                        End If
                    End If
                Next

                If Not bTop5Flag And TeamList.Item(iTeam).CurrentBudget > 1000 And TeamList.Item(iTeam).GetTransferContact(30) = 0 Then
                    bCampaignOK = True
                Else
                    bCampaignOK = False
                End If

                ' An offer is allowed only if this team has not yet offered this transfer, a
                ' scholarship is available, and the roster has fewer than 15 players.
                If Not TransferList.Item(HasScholarshipOffer).GetScholarshipOffer(iTeam) And TeamList.Item(iTeam).ScholarshipsAvail > 0 And TeamList.Item(iTeam).NumPlayers < 15 Then
                    bOfferOK = True
                Else
                    bOfferOK = False
                End If
            Else
                ' With no player chosen, every pane element is emptied so no earlier player stays
                ' on screen.
                webui.html("#imgplayerpic", "<img src=''>")
                webui.html("#imgclothespic", "<img src=''>")
                webui.html("#playername", "")
                webui.html("#playerpos", "")
                webui.html("#playerinfo", "")
                webui.html("#playertop5", "")
            End If 'player chosen
        End If 'iteam
        retDict.Add("scoutok", bScoutOK)
        retDict.Add("contactok", bContactOK)
        retDict.Add("mediakitok", bMediaOK)
        retDict.Add("campaignok", bCampaignOK)
        retDict.Add("offerok", bOfferOK)
        Return (retDict)
    End Function

    ''' <summary>
    ''' Puts the chosen player's ID in the first empty slot 1 to 20, takes 200 from the budget and
    ''' lowers iScouts. When all 20 slots are full nothing changes, but the labels are still
    ''' rewritten. The budget and duplicate conditions are evaluated in loadShowPlayer, not here.
    ''' Returns Nothing.
    ''' </summary>
    Function loadScout(webui As ElectricUI.WebUI, jsonObj As Object)

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")

        If iPlayerChosen > 0 Then
            Dim i As Integer
            For i = 1 To 20
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    ' The player ID is stored directly here, while the contact, media kit and
                    ' campaign handlers store a TransferList index.
                    TeamList.Item(iTeam).SetTransferContact(iPlayerChosen, i)
                    TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - 200
                    iScouts -= 1
                    i = 20
                End If
            Next i

            webui.html("#labScout", iScouts)
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"))
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Takes the first empty slot 21 to 25 and stores the chosen player's TransferList index there,
    ''' charging 100 and lowering iContacts. If the player is not in TransferList, nothing is stored
    ''' or charged, but the search still stops at that first empty slot.
    ''' </summary>
    Function loadContact(webui As ElectricUI.WebUI, jsonObj As Object)

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")

        If iPlayerChosen > 0 Then 'reach out
            Dim i As Integer
            For i = 21 To 25
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    ' The index rather than the player ID is stored, and loadShowPlayer and
                    ' loadShowTransfers resolve it back through TransferList.
                    For j = 1 To TransferList.Count
                        If TransferList.Item(j).PlayerID = iPlayerChosen Then
                            TeamList.Item(iTeam).SetTransferContact(j, i)
                            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - 100
                            iContacts -= 1
                        End If
                    Next j
                    ' Forcing i to 25 ends the outer loop after the first empty slot, so one call
                    ' fills at most one slot.
                    i = 25
                End If
            Next i

            webui.html("#labContact", iContacts)
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"))
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Follows the same pattern as loadContact for slots 26 to 28, at a cost of 500 per slot, and
    ''' adjusts iMediaKits.
    ''' </summary>
    Function loadMediaKit(webui As ElectricUI.WebUI, jsonObj As Object)

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")

        If iPlayerChosen > 0 Then 'reach out
            Dim i As Integer
            For i = 26 To 28
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    For j = 1 To TransferList.Count
                        If TransferList.Item(j).PlayerID = iPlayerChosen Then
                            TeamList.Item(iTeam).SetTransferContact(j, i)
                            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - 500
                            iMediaKits -= 1
                        End If
                    Next j
                    i = 28
                End If
            Next i

            webui.html("#labMediaKit", iMediaKits)
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"))
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Follows the same pattern as loadContact for slots 29 and 30, at a cost of 1000 per slot, and
    ''' adjusts iCampaigns.
    ''' </summary>
    Function loadCampaign(webui As ElectricUI.WebUI, jsonObj As Object)

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")

        If iPlayerChosen > 0 Then 'reach out
            Dim i As Integer
            For i = 29 To 30
                If TeamList.Item(iTeam).GetTransferContact(i) = 0 Then
                    For j = 1 To TransferList.Count
                        If TransferList.Item(j).PlayerID = iPlayerChosen Then
                            TeamList.Item(iTeam).SetTransferContact(j, i)
                            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - 1000
                            iCampaigns -= 1
                        End If
                    Next j
                    i = 30
                End If
            Next i

            webui.html("#labCampaign", iCampaigns)
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"))
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Uses one of the team's scholarships and flags every TransferList entry for the chosen player
    ''' as holding this team's offer. The count drops once, before the search and regardless of
    ''' matches. The availability and roster checks live in loadShowPlayer.
    ''' </summary>
    Function loadOffer(webui As ElectricUI.WebUI, jsonObj As Object)

        iPlayerChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTransfer")

        If iPlayerChosen > 0 Then
            TeamList.Item(iTeam).ScholarshipsAvail = TeamList.Item(iTeam).ScholarshipsAvail - 1
            For i = 1 To TransferList.Count
                If TransferList.Item(i).PlayerID = iPlayerChosen Then
                    TransferList.Item(i).SetScholarshipOffer(True, iTeam)
                End If
            Next i
            webui.html("#labScholarships", TeamList.Item(iTeam).ScholarshipsAvail)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Multiplayer leagues write the transfers binary instead of advancing. Otherwise, when a user
    ''' is loaded, GetCoachID(1) to GetCoachID(4) must all be nonzero before a new CTransfers runs
    ''' InitializeTransfers. With no user loaded the coach check is skipped.
    ''' </summary>
    Function loadAdvance(webui As ElectricUI.WebUI, jsonObj As Object)

        Dim ct As New CTransfers
        If League.IsMPLeague Then
            CreateTransfersBinary()
        Else
            Dim bReady As Boolean
            bReady = True
            If UserLoaded > 0 Then
                For i = 1 To 4
                    If TeamList.Item(iTeam).GetCoachID(i) = 0 Then
                        bReady = False
                    End If
                Next i
            End If

            If bReady Then
                ct.InitializeTransfers()
            Else
                ' The message is placed inside single quotes in the JavaScript call, so it must
                ' contain no apostrophe.
                Dim sHTML As String = "Your team is missing one more more assistant coaches. Please proceed to the staff page and click the VIEW COACHES button to hire any missing coaches."
                g_webUI.executeJavaScript("_e.include.msgboxToast('" & sHTML & "')")
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores transferid at position listcounter in CardOrder, which lets the page overwrite the
    ''' order that loadShowTransfers wrote. Returns Nothing.
    ''' </summary>
    Function loadUpdateTransferCardOrder(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim listcounter As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "listcounter")
        Dim transferID As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "transferid")

        CardOrder(listcounter) = transferID

        Return Nothing

    End Function
End Class
