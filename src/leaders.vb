' Runs the league-leaders page. It fills the page's dropdowns, shows five leader cards, and builds
' either a ranked player table or a team stat table as HTML strings that are pushed through webui
' or returned to the caller. OnLoadEnd resets the selection fields and renders the menus.
' loadConfChange, loadPageChange, loadStatChange and loadLeaders each copy the caller's current
' selections from a JavaScript data object into those fields before acting on them. The fields are
' the shared state: loadLeaders sets them, SortPlayerLeaders reads them to filter and rank players
' into sPlayerList and lTotal, and the table loop then reads those results back. The leader cards
' come from GetLeagueLeaders or GetTeamLeaders, which fill iLeaders and dLeaders before any card
' markup is written.
Imports ElectricUI
Imports System.Text
Public Class leaders
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Conference filter shared by every query. A value of 0 selects the whole league; any other
    ''' value is compared with a team's ConferenceID. It is set from the "conf" entry of the data
    ''' object.
    ''' </summary>
    Dim iConfLeaders As Integer
    ''' <summary>
    ''' A value of 1 selects the player views and any other value selects the team views. It decides
    ''' both which stat menu getStatChosen builds and which branch runs in loadConfChange and
    ''' loadLeaders.
    ''' </summary>
    Dim iPageType As Integer
    ''' <summary>
    ''' The selected stat-menu value. For players it is 0 to 19, matching getStatChosen's item
    ''' values. For teams, 1 is offensive, 2 defensive, 3 misc, and any other value the advanced
    ''' table.
    ''' </summary>
    Dim iCategoryChosen As Integer
    ''' <summary>
    ''' iStatType 0 gives per-game views and any other value gives totals. iStatChoice picks the
    ''' time frame: 0 reads CurrentStatsList, and 1 to 4 read TourneyStatsList rows whose
    ''' TournamentID equals the value.
    ''' </summary>
    Dim iStatType, iStatChoice As Integer
    ''' <summary>
    ''' Position filter read by SortPlayerLeaders: 0 means no filter, 1 keeps positions up to 2, 2
    ''' keeps positions 3 to 4, and any other value keeps positions 5 and up.
    ''' </summary>
    Dim iPosFilter As Integer
    ''' <summary>
    ''' Experience filter read by SortPlayerLeaders; 0 turns it off.
    ''' </summary>
    Dim iYearFilter As Integer
    ''' <summary>
    ''' Count of players SortPlayerLeaders let through. loadLeaders zeroes it before sorting because
    ''' the sort only ever adds to it, and the row loop then walks sPlayerList from 1 to this count.
    ''' </summary>
    Dim lTotal As Integer
    ''' <summary>
    ''' Ranked player IDs stored as strings, with slot 1 receiving the last item of the sorted list.
    ''' Slot 0 is never written by the copy loop. SortPlayerLeaders clears the whole array and
    ''' refills it on each call.
    ''' </summary>
    Dim sPlayerList(6000) As String
    Dim sTeamList(363) As String
    ''' <summary>
    ''' Five leader-card slots, indexed 1 to 5, for points, assists, rebounds, blocks and steals.
    ''' iLeaders holds a PlayerList or TeamList index (0 when nothing qualified), and dLeaders holds
    ''' the matching per-game value that the card prints.
    ''' </summary>
    Dim iLeaders(5) As Integer
    Dim dLeaders(5) As Double

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        'Specify the most common actions to take when entering this page.
        sLastForm = sActiveForm
        sActiveForm = "LeagueLeaders"
        UseCardOrder = False


    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub


    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        ' Builds the header from the league name, prefixed with the league logo only when that
        ' file exists under the assn logo folder. A missing logo file therefore shows the title
        ' text alone instead of a broken image.
        Dim sTitle As String = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sTitle)
        Else
            webui.setCenterWindowRegion(sTitle)
        End If
        ' The current date from GetToday goes into the right-hand window region.
        Dim sToday As String = GetToday()
        webui.setRightWindowRegion(sToday)
        ' These defaults are reset on every page load: whole league, player view, category 2
        ' (Points Per Game in the per-game menu), per-game stats, regular season, and no position
        ' or year filter. They must be set before the menus below, because getStatChosen reads
        ' iPageType and iStatType to decide which items to emit.
        iConfLeaders = 0
        iPageType = 1
        iCategoryChosen = 2
        iStatType = 0
        iStatChoice = 0
        iPosFilter = 0
        iYearFilter = 0

        ' Each dropdown receives its item markup. The data-value attributes in that markup are the
        ' numbers the later handlers read back as conf, pagetype, categorychosen and statchoice.
        webui.html("#ddselectconf", getConfs())
        webui.html("#ddselectpage", getPageType())
        webui.html("#ddselectstat", getStatChosen())
        webui.html("#ddselecttime", getTimeFrames())

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)


    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        'This function returns the background for the page
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the conference menu. Names and IDs are copied into parallel arrays and sorted
    ''' alphabetically by name. They are then emitted as items whose data-value is the conference
    ''' ID, after an "Entire League" item with value 0.
    ''' </summary>
    Private Function getConfs() 'Works
        Dim sb As New StringBuilder
        Dim i, j As Integer

        ' Each array has slots 0 to 35, and only 1 through ConferenceList.Count are used, so the
        ' conference count has to stay at 35 or below for these writes to stay in range.
        Dim sConfChoice(35) As String
        Dim iConfChoiceID(35) As Integer

        For i = 1 To ConferenceList.Count
            sConfChoice(i) = ConferenceList.Item(i).GetConfName
            iConfChoiceID(i) = ConferenceList.Item(i).ConferenceID
        Next

        ' Bubble sort on the names. Every swap moves the name and the ID together, so each ID
        ' stays paired with its name. For example, names West, East with IDs 1, 2 become East,
        ' West with IDs 2, 1. The outer loop always makes Count full passes of Count−1 adjacent
        ' comparisons.
        For i = 1 To ConferenceList.Count
            For j = 1 To ConferenceList.Count - 1
                If sConfChoice(j) > sConfChoice(j + 1) Then
                    Dim sTempName As String = sConfChoice(j)
                    sConfChoice(j) = sConfChoice(j + 1)
                    sConfChoice(j + 1) = sTempName
                    Dim iTemp As Integer = iConfChoiceID(j)
                    iConfChoiceID(j) = iConfChoiceID(j + 1)
                    iConfChoiceID(j + 1) = iTemp
                End If
            Next
        Next

        ' The leading value-0 item matches the iConfLeaders = 0 case, which every filter in this
        ' class treats as the whole league.
        sb.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> Entire League</div>")

        ' Each conference is fetched again by its sorted ID, using Item with that ID, to get the
        ' logo and display name in alphabetical order.
        For i = 1 To ConferenceList.Count
            sb.Append("<div Class='item' data-value='" & iConfChoiceID(i) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfChoiceID(i)).GetLogoPath() & "'>" & ConferenceList.Item(iConfChoiceID(i)).GetConfName() & "</div>")
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Offers value 1 for players and 2 for teams. The handlers only test for 1, so any value other
    ''' than 1 ends up in the team branch.
    ''' </summary>
    Private Function getPageType()
        Dim sb As New StringBuilder

        sb.Append("<div Class='item' data-value='1'><i class='user circle icon'></i>View Players</div>")
        sb.Append("<div Class='item' data-value='2'><i class='users icon'></i>View Teams</div>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The items emitted depend on the iPageType and iStatType fields, so those must already hold
    ''' the intended values when this runs. Player values 0 to 19 line up with the iCategoryChosen
    ''' chains in loadLeaders, and team values 1 to 4 with its team branches.
    ''' </summary>
    Private Function getStatChosen() 'Works
        Dim sb As New StringBuilder

        ' The per-game labels. Each data-value maps in loadLeaders to a per-game key such as "PPG"
        ' or "FGAPG" for SortPlayerLeaders.
        If iPageType = 1 Then
            If iStatType = 0 Then
                sb.Append("<div Class='item' data-value='0'>Games</div>")
                sb.Append("<div Class='item' data-value='1'>Minutes Per Game</div>")
                sb.Append("<div Class='item' data-value='2'>Points Per Game</div>")
                sb.Append("<div Class='item' data-value='3'>Assists Per Game</div>")
                sb.Append("<div Class='item' data-value='4'>Rebounds Per Game</div>")
                sb.Append("<div Class='item' data-value='5'>Blocks Per Game</div>")
                sb.Append("<div Class='item' data-value='6'>Steals Per Game</div>")
                sb.Append("<div Class='item' data-value='7'>FGA Per Game</div>")
                sb.Append("<div Class='item' data-value='8'>FGM Per Game</div>")
                sb.Append("<div Class='item' data-value='9'>Field Goal %</div>")
                sb.Append("<div Class='item' data-value='10'>3PA Per Game</div>")
                sb.Append("<div Class='item' data-value='11'>3PM Per Game</div>")
                sb.Append("<div Class='item' data-value='12'>3 Point %</div>")
                sb.Append("<div Class='item' data-value='13'>FTA Per Game</div>")
                sb.Append("<div Class='item' data-value='14'>FTM Per Game</div>")
                sb.Append("<div Class='item' data-value='15'>Free Throw %</div>")
                sb.Append("<div Class='item' data-value='16'>Turnovers Per Game</div>")
                sb.Append("<div Class='item' data-value='17'>Efficiency</div>")
                sb.Append("<div Class='item' data-value='18'>Double Doubles</div>")
                sb.Append("<div Class='item' data-value='19'>Triple Doubles</div>")
            Else
                ' The totals labels reuse the same 0–19 values. A selected number therefore names
                ' the same stat in either mode, and only the key string and the formatting in
                ' loadLeaders change.
                sb.Append("<div Class='item' data-value='0'>Games</div>")
                sb.Append("<div Class='item' data-value='1'>Minutes</div>")
                sb.Append("<div Class='item' data-value='2'>Points</div>")
                sb.Append("<div Class='item' data-value='3'>Assists</div>")
                sb.Append("<div Class='item' data-value='4'>Rebounds</div>")
                sb.Append("<div Class='item' data-value='5'>Blocks</div>")
                sb.Append("<div Class='item' data-value='6'>Steals</div>")
                sb.Append("<div Class='item' data-value='7'>Field Goal Attempts</div>")
                sb.Append("<div Class='item' data-value='8'>Field Goals Made</div>")
                sb.Append("<div Class='item' data-value='9'>Field Goal %</div>")
                sb.Append("<div Class='item' data-value='10'>3 Point Attempts</div>")
                sb.Append("<div Class='item' data-value='11'>3 Pointers Made</div>")
                sb.Append("<div Class='item' data-value='12'>3 Point %</div>")
                sb.Append("<div Class='item' data-value='13'>Free Throw Attempts</div>")
                sb.Append("<div Class='item' data-value='14'>Free Throws Made</div>")
                sb.Append("<div Class='item' data-value='15'>Free Throw %</div>")
                sb.Append("<div Class='item' data-value='16'>Turnovers</div>")
                sb.Append("<div Class='item' data-value='17'>Efficiency</div>")
                sb.Append("<div Class='item' data-value='18'>Double Doubles</div>")
                sb.Append("<div Class='item' data-value='19'>Triple Doubles</div>")
            End If
        Else
            ' In the team menu, value 4 reaches the advanced table through the final Else in
            ' loadLeaders rather than through an explicit test.
            sb.Append("<div Class='item' data-value='1'>Offensive Stats</div>")
            sb.Append("<div Class='item' data-value='2'>Defensive Stats</div>")
            sb.Append("<div Class='item' data-value='3'>Misc. Stats</div>")
            sb.Append("<div Class='item' data-value='4'>Advanced Stats</div>")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The time-frame values 0 to 4 become iStatChoice. Value 0 ranks from CurrentStatsList; 1 to 4
    ''' rank from TourneyStatsList rows whose TournamentID equals the value. The labels take the
    ''' tournament names from League.
    ''' </summary>
    Private Function getTimeFrames() 'Works

        Dim sb As New StringBuilder

        sb.Append("<div Class='item' data-value='0'><i class='basketball ball icon'></i>Regular Season</div>")
        sb.Append("<div Class='item' data-value='1'><i class='trophy icon'></i>" & League.GetMainTourn & " Tournament</div>")
        sb.Append("<div Class='item' data-value='2'><i class='trophy icon'></i>" & League.GetSecondTourn & " Tournament</div>")
        sb.Append("<div Class='item' data-value='3'><i class='trophy icon'></i>" & League.GetThirdTourn & " Tournament</div>")
        sb.Append("<div Class='item' data-value='4'><i class='trophy icon'></i>" & League.GetFourthTourn & " Tournament</div>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns a dictionary with the single key "conf". Its value is the conference of the team
    ''' coached by League.CoachLoaded, or 0 when no coach is loaded or that coach's TeamID is 0 or
    ''' below.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)


        Dim newDict As New Dictionary(Of String, Object)

        ' The nested checks mean TeamList is only read with a positive TeamID. Every other case
        ' falls through to the whole-league value 0.
        If League.CoachLoaded > 0 Then
            If CoachList.Item(League.CoachLoaded).TeamID > 0 Then
                newDict.Add("conf", TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).ConferenceID)
            Else
                newDict.Add("conf", 0)
            End If
        Else
            newDict.Add("conf", 0)
        End If

        Return newDict

    End Function

    Public Function loadConfChange(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        ' Both values are read before anything else, because GetLeagueLeaders and GetTeamLeaders
        ' filter on iConfLeaders and the branch below is chosen by iPageType.
        iConfLeaders = HelperLib.getValueFromJSDataObject(jsonObj, "conf", Nothing)
        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)

        ' The banner call receives 1000 rather than 0 when the whole league is selected, and the
        ' conference ID otherwise.
        If iConfLeaders = 0 Then
            ShowLeagueBanner(1000, " Leaders")
        Else
            ShowLeagueBanner(iConfLeaders, " Leaders")
        End If

        If iPageType = 1 Then

            ' GetLeagueLeaders refills iLeaders and dLeaders from regular-season per-game stats
            ' for the current conference. The cards below only read those slots.
            GetLeagueLeaders()

            Dim sPath As String
            Dim sFolder As String

            ' Each of the five cards follows this pattern, with element IDs suffixed ppg, apg,
            ' rpg, bpg and spg for slots 1 to 5. A slot value of 0 means no player had a positive
            ' value, and the Else block then blanks every element of the card.
            If iLeaders(1) > 0 Then
                With PlayerList.Item(iLeaders(1))
                    ' The player's photo is shown only when the file exists under
                    ' League.GetPhotoPath. Otherwise default.png is shown and the jersey layer is
                    ' emptied.
                    If fileExists(League.GetPhotoPath & .GetPhoto) = True Then
                        sPath = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicppg", "<img src='" & sPath & "' style='max-width:185px; max-height:135px'>")

                        ' Photos in the "fac/" folder, and default.png, get a jersey overlay. The
                        ' overlay is the team's jersey image, named like the team logo, when that
                        ' file exists in the application's jersey folder; otherwise it is FA.png.
                        ' Players with TeamID 0 or below also get FA.png. All other photos get an
                        ' empty jersey layer.
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sFolder = TeamList.Item(.TeamID).GetLogoPath 'jerseys use the same name as the team logo
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sFolder) = True Then
                                    webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/" & sFolder & "' style='max-width:185px; max-height:135px'>")
                                Else
                                    webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                                End If
                            Else
                                webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                            End If
                        Else
                            webui.html("#imgclothespicppg", "<img src=''")
                        End If
                    Else
                        webui.html("#imguserpicppg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>")
                        webui.html("#imgclothespicppg", "<img src=''>")
                    End If
                    ' The name is rendered as a player-link anchor carrying a playerID attribute,
                    ' with the same markup the leaders table uses for its rows.
                    webui.html("#leaderppg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                    ' Shows the jersey number followed by the upper-cased full position name, for
                    ' example "#23 - " and then whatever ConvertFullPosition returns for
                    ' .Position.
                    webui.html("#bioppg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)))
                    webui.html("#logoppg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>")
                    webui.html("#teamppg", If(TeamList.Item(.TeamID).GetSchoolName, ""))
                    ' The stored per-game value is printed to one decimal, so 23.456 shows as
                    ' "23.5".
                    webui.html("#statppg", "<h5><b><i>" & Format(dLeaders(1), "0.0") & " POINTS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicppg", "<img src=''")
                webui.html("#imgclothespicppg", "<img src=''>")
                webui.html("#leaderppg", "")
                webui.html("#bioppg", "")
                webui.html("#logoppg", "<img src=''>")
                webui.html("#teamppg", "")
                webui.html("#statppg", "")
            End If

            ' The assists card (suffix apg) uses the same pattern, fed by slot 2.
            If iLeaders(2) > 0 Then
                With PlayerList.Item(iLeaders(2))
                    If fileExists(League.GetPhotoPath & .GetPhoto) = True Then
                        sPath = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicapg", "<img src='" & sPath & "' style='max-width:185px; max-height:135px'>")
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sFolder = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sFolder) = True Then
                                    webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/" & sFolder & "' style='max-width:185px; max-height:135px'>")
                                Else
                                    webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                                End If
                            Else
                                webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                            End If
                        Else
                            webui.html("#imgclothespicapg", "<img src=''>")
                        End If
                    Else
                        webui.html("#imguserpicapg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>")
                        webui.html("#imgclothespicapg", "<img src=''>")
                    End If
                    webui.html("#leaderapg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                    webui.html("#bioapg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)))
                    webui.html("#logoapg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>")
                    webui.html("#teamapg", If(TeamList.Item(.TeamID).GetSchoolName, ""))
                    webui.html("#statapg", "<h5><b><i>" & Format(dLeaders(2), "0.0") & " ASSISTS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicapg", "<img src=''")
                webui.html("#imgclothespicapg", "<img src=''>")
                webui.html("#leaderapg", "")
                webui.html("#bioapg", "")
                webui.html("#logoapg", "<img src=''>")
                webui.html("#teamapg", "")
                webui.html("#statapg", "")
            End If

            ' The rebounds card (suffix rpg) uses the same pattern, fed by slot 3.
            If iLeaders(3) > 0 Then
                With PlayerList.Item(iLeaders(3))
                    If fileExists(League.GetPhotoPath & .GetPhoto) = True Then
                        sPath = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicrpg", "<img src='" & sPath & "' style='max-width:185px; max-height:135px'>")
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sFolder = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sFolder) = True Then
                                    webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/" & sFolder & "' style='max-width:185px; max-height:135px'>")
                                Else
                                    webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                                End If
                            Else
                                webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                            End If
                        Else
                            webui.html("#imgclothespicrpg", "<img src=''>")
                        End If
                    Else
                        webui.html("#imguserpicrpg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>")
                        webui.html("#imgclothespicrpg", "<img src=''>")
                    End If
                    webui.html("#leaderrpg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                    webui.html("#biorpg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)))
                    webui.html("#logorpg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>")
                    webui.html("#teamrpg", If(TeamList.Item(.TeamID).GetSchoolName, ""))
                    webui.html("#statrpg", "<h5><b><i>" & Format(dLeaders(3), "0.0") & " REBOUNDS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicrpg", "<img src=''")
                webui.html("#imgclothespicrpg", "<img src=''>")
                webui.html("#leaderrpg", "")
                webui.html("#biorpg", "")
                webui.html("#logorpg", "<img src=''>")
                webui.html("#teamrpg", "")
                webui.html("#statrpg", "")
            End If

            ' The blocks card (suffix bpg) uses the same pattern, fed by slot 4.
            If iLeaders(4) > 0 Then
                With PlayerList.Item(iLeaders(4))
                    If fileExists(League.GetPhotoPath & .GetPhoto) = True Then
                        sPath = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicbpg", "<img src='" & sPath & "' style='max-width:185px; max-height:135px'>")
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sFolder = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sFolder) = True Then
                                    webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/" & sFolder & "' style='max-width:185px; max-height:135px'>")
                                Else
                                    webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                                End If
                            Else
                                webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                            End If
                        Else
                            webui.html("#imgclothespicbpg", "<img src=''>")
                        End If
                    Else
                        webui.html("#imguserpicbpg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>")
                        webui.html("#imgclothespicbpg", "<img src=''>")
                    End If
                    webui.html("#leaderbpg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                    webui.html("#biobpg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)))
                    webui.html("#logobpg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>")
                    webui.html("#teambpg", If(TeamList.Item(.TeamID).GetSchoolName, ""))
                    webui.html("#statbpg", "<h5><b><i>" & Format(dLeaders(4), "0.0") & " BLOCKS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicbpg", "<img src=''")
                webui.html("#imgclothespicbpg", "<img src=''>")
                webui.html("#leaderbpg", "")
                webui.html("#biobpg", "")
                webui.html("#logobpg", "<img src=''>")
                webui.html("#teambpg", "")
                webui.html("#statbpg", "")
            End If

            ' The steals card (suffix spg) uses the same pattern, fed by slot 5.
            If iLeaders(5) > 0 Then
                With PlayerList.Item(iLeaders(5))
                    If fileExists(League.GetPhotoPath & .GetPhoto) = True Then
                        sPath = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicspg", "<img src='" & sPath & "' style='max-width:185px; max-height:135px'>")
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sFolder = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sFolder) = True Then
                                    webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/" & sFolder & "' style='max-width:185px; max-height:135px'>")
                                Else
                                    webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                                End If
                            Else
                                webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>")
                            End If
                        Else
                            webui.html("#imgclothespicspg", "<img src=''>")
                        End If
                    Else
                        webui.html("#imguserpicspg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>")
                        webui.html("#imgclothespicspg", "<img src=''>")
                    End If
                    webui.html("#leaderspg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                    webui.html("#biospg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)))
                    webui.html("#logospg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>")
                    webui.html("#teamspg", If(TeamList.Item(.TeamID).GetSchoolName, ""))
                    webui.html("#statspg", "<h5><b><i>" & Format(dLeaders(5), "0.0") & " STEALS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicspg", "<img src=''")
                webui.html("#imgclothespicspg", "<img src=''>")
                webui.html("#leaderspg", "")
                webui.html("#biospg", "")
                webui.html("#logospg", "<img src=''>")
                webui.html("#teamspg", "")
                webui.html("#statspg", "")
            End If

        Else
            ' In the team view, GetTeamLeaders fills the same five slots with TeamList indices and
            ' per-game values, using Wins plus Losses as the game count. The same card elements
            ' are reused with team content.
            GetTeamLeaders()

            Dim sPath As String
            Dim sColor As String

            If iLeaders(1) > 0 Then
                ' In a team card, the photo element becomes a 150×135 blank image painted in the
                ' team's primary color, and the jersey element shows the team logo beside it,
                ' shifted 8px. The school name goes on the leader line, so bio, small logo and
                ' team name are cleared.
                With TeamList.Item(iLeaders(1))
                    sPath = "disk://graphics/logos/" & .GetLogoPath
                    ' PrimeColor is treated as an OLE color integer. ColorTranslator.FromOle turns
                    ' it into a Color, and ToHtml yields a CSS-usable string such as "#1E90FF" or
                    ' a known color name.
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicppg", "<img height='135px' width='150px' style='background-color:" & sColor & "'>")
                    webui.html("#imgclothespicppg", "<img src=" & sPath & " height='135px' width='135px' style='margin-left:8px;'>")
                    webui.html("#leaderppg", If(.GetSchoolName, ""))
                    webui.html("#bioppg", "")
                    webui.html("#logoppg", "<img src=''>")
                    webui.html("#teamppg", "")
                    webui.html("#statppg", "<h5><b><i>" & Format(dLeaders(1), "0.0") & " POINTS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicppg", "<img src=''")
                webui.html("#imgclothespicppg", "<img src=''>")
                webui.html("#leaderppg", "")
                webui.html("#bioppg", "")
                webui.html("#logoppg", "<img src=''>")
                webui.html("#teamppg", "")
                webui.html("#statppg", "")
            End If

            ' The assists team card follows the same layout, fed by slot 2.
            If iLeaders(2) > 0 Then
                With TeamList.Item(iLeaders(2))
                    sPath = "disk://graphics/logos/" & .GetLogoPath
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicapg", "<img height='135px' width='150px' style='background-color:" & sColor & "'>")
                    webui.html("#imgclothespicapg", "<img src=" & sPath & " height='135px' width='135px' style='margin-left:8px;'>")
                    webui.html("#leaderapg", If(.GetSchoolName, ""))
                    webui.html("#bioapg", "")
                    webui.html("#logoapg", "<img src=''>")
                    webui.html("#teamapg", "")
                    webui.html("#statapg", "<h5><b><i>" & Format(dLeaders(2), "0.0") & " ASSISTS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicapg", "<img src=''")
                webui.html("#imgclothespicapg", "<img src=''>")
                webui.html("#leaderapg", "")
                webui.html("#bioapg", "")
                webui.html("#logoapg", "<img src=''>")
                webui.html("#teamapg", "")
                webui.html("#statapg", "")
            End If

            ' The rebounds team card follows the same layout, fed by slot 3.
            If iLeaders(3) > 0 Then
                With TeamList.Item(iLeaders(3))
                    sPath = "disk://graphics/logos/" & .GetLogoPath
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicrpg", "<img height='135px' width='150px' style='background-color:" & sColor & "'>")
                    webui.html("#imgclothespicrpg", "<img src=" & sPath & " height='135px' width='135px' style='margin-left:8px;'>")
                    webui.html("#leaderrpg", If(.GetSchoolName, ""))
                    webui.html("#biorpg", "")
                    webui.html("#logorpg", "<img src=''>")
                    webui.html("#teamrpg", "")
                    webui.html("#statrpg", "<h5><b><i>" & Format(dLeaders(3), "0.0") & " REBOUNDS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicrpg", "<img src=''")
                webui.html("#imgclothespicrpg", "<img src=''>")
                webui.html("#leaderrpg", "")
                webui.html("#biorpg", "")
                webui.html("#logorpg", "<img src=''>")
                webui.html("#teamrpg", "")
                webui.html("#statrpg", "")
            End If

            ' The blocks team card follows the same layout, fed by slot 4.
            If iLeaders(4) > 0 Then
                With TeamList.Item(iLeaders(4))
                    sPath = "disk://graphics/logos/" & .GetLogoPath
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicbpg", "<img height='135px' width='150px' style='background-color:" & sColor & "'>")
                    webui.html("#imgclothespicbpg", "<img src=" & sPath & " height='135px' width='135px' style='margin-left:8px;'>")
                    webui.html("#leaderbpg", If(.GetSchoolName, ""))
                    webui.html("#biobpg", "")
                    webui.html("#logobpg", "<img src=''>")
                    webui.html("#teambpg", "")
                    webui.html("#statbpg", "<h5><b><i>" & Format(dLeaders(4), "0.0") & " BLOCKS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicbpg", "<img src=''")
                webui.html("#imgclothespicbpg", "<img src=''>")
                webui.html("#leaderbpg", "")
                webui.html("#biobpg", "")
                webui.html("#logobpg", "<img src=''>")
                webui.html("#teambpg", "")
                webui.html("#statbpg", "")
            End If

            ' The steals team card follows the same layout, fed by slot 5.
            If iLeaders(5) > 0 Then
                With TeamList.Item(iLeaders(5))
                    sPath = "disk://graphics/logos/" & .GetLogoPath
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicspg", "<img height='135px' width='150px' style='background-color:" & sColor & "'>")
                    webui.html("#imgclothespicspg", "<img src=" & sPath & " height='135px' width='135px' style='margin-left:8px;'>")
                    webui.html("#leaderspg", If(.GetSchoolName, ""))
                    webui.html("#biospg", "")
                    webui.html("#logospg", "<img src=''>")
                    webui.html("#teamspg", "")
                    webui.html("#statspg", "<h5><b><i>" & Format(dLeaders(5), "0.0") & " STEALS PER GAME</i></b></h5>")
                End With
            Else
                webui.html("#imguserpicspg", "<img src=''")
                webui.html("#imgclothespicspg", "<img src=''>")
                webui.html("#leaderspg", "")
                webui.html("#biospg", "")
                webui.html("#logospg", "<img src=''>")
                webui.html("#teamspg", "")
                webui.html("#statspg", "")
            End If
        End If

    End Function

    ''' <summary>
    ''' Only the stat menu is rebuilt for the new page type. iStatType keeps its previous value, and
    ''' the cards and table stay as they were until loadConfChange or loadLeaders runs.
    ''' </summary>
    Public Function loadPageChange(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)
        webui.html("#ddselectstat", getStatChosen())

    End Function

    ''' <summary>
    ''' Re-reads the page type along with the stat type, so getStatChosen picks the right label set;
    ''' for example, switching stattype from 0 to 1 turns "Points Per Game" into "Points".
    ''' </summary>
    Public Function loadStatChange(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)
        iStatType = HelperLib.getValueFromJSDataObject(jsonObj, "stattype", Nothing)
        webui.html("#ddselectstat", getStatChosen())

    End Function

    ''' <summary>
    ''' Builds and returns the inner HTML of the leaders table: a thead plus a tbody. The player
    ''' view ranks through SortPlayerLeaders and lists at most lTotal rows. The team view writes one
    ''' unsorted row per team in the selected conference, in TeamList order.
    ''' </summary>
    Public Function loadLeaders(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim sStat As String
        Dim i As Integer
        Dim sRank As String
        Dim sName As String
        Dim sValue As String
        Dim dValue As Double

        Dim sb As New StringBuilder

        ' All seven selections are read on every call. SortPlayerLeaders filters on iConfLeaders,
        ' iPosFilter, iYearFilter and iStatChoice, so they must be current before the sort below.
        iConfLeaders = HelperLib.getValueFromJSDataObject(jsonObj, "conf", Nothing)
        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)
        iCategoryChosen = HelperLib.getValueFromJSDataObject(jsonObj, "categorychosen", Nothing)
        iStatType = HelperLib.getValueFromJSDataObject(jsonObj, "stattype", Nothing)
        iStatChoice = HelperLib.getValueFromJSDataObject(jsonObj, "statchoice", Nothing)
        iPosFilter = HelperLib.getValueFromJSDataObject(jsonObj, "posfilter", Nothing)
        iYearFilter = HelperLib.getValueFromJSDataObject(jsonObj, "yearfilter", Nothing)

        If iPageType = 1 Then
            sb.Append("<thead><tr><th>RANK</th><th>NAME</th><th>STAT</th></tr></thead>")
            sb.Append("<tbody>")

            ' lTotal is zeroed here because SortPlayerLeaders only increments it. Without this
            ' reset, counts from earlier calls would add up.
            lTotal = 0

            ' In per-game mode each category maps to a key string that SortPlayerLeaders matches
            ' by exact text. A category outside 0 to 19 runs no sort, so lTotal stays 0 and the
            ' table body is empty.
            If iStatType = 0 Then
                If iCategoryChosen = 0 Then 'Games
                    sStat = "Games"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 1 Then 'Minutes Per Game
                    sStat = "MPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 2 Then 'Points Per Game
                    sStat = "PPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 3 Then 'Assists per Game
                    sStat = "APG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 4 Then 'Rebounds Per Game
                    sStat = "RPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 5 Then 'Blocks Per Game
                    sStat = "BPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 6 Then 'Steals Per Game
                    sStat = "SPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 7 Then 'FGA per Game
                    sStat = "FGAPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 8 Then 'FGM per Game
                    sStat = "FGMPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 9 Then 'Field Goal %
                    sStat = "FG%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 10 Then 'Three point attempts per game
                    sStat = "3PAPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 11 Then 'Three point made per game
                    sStat = "3PMPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 12 Then 'Three point %
                    sStat = "3P%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 13 Then 'FTA Per Game
                    sStat = "FTAPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 14 Then 'FTM Per Game
                    sStat = "FTMPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 15 Then 'Free Throw %
                    sStat = "FT%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 16 Then 'Turnovers per Game
                    sStat = "TOPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 17 Then 'Efficiency per Game
                    sStat = "EFFPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 18 Then 'Double Doubles
                    sStat = "DD"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 19 Then 'Triple Doubles
                    sStat = "TD"
                    SortPlayerLeaders(sStat)
                End If
            Else
                ' In totals mode, categories 9, 12 and 15 use the same percentage keys as per-game
                ' mode, and 17 to 19 reuse "EFFPG", "DD" and "TD". Efficiency is therefore ranked
                ' per game in both modes.
                If iCategoryChosen = 0 Then 'Games
                    sStat = "Games"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 1 Then 'Minutes
                    sStat = "Minutes"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 2 Then 'Points 
                    sStat = "Points"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 3 Then 'Assists 
                    sStat = "Assists"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 4 Then 'Rebounds
                    sStat = "Rebounds"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 5 Then 'Blocks
                    sStat = "Blocks"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 6 Then 'Steals
                    sStat = "Steals"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 7 Then 'FGA
                    sStat = "FGA"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 8 Then 'FGM 
                    sStat = "FGM"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 9 Then 'Field Goal %
                    sStat = "FG%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 10 Then 'Three point attempts
                    sStat = "3PA"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 11 Then 'Three pointers made
                    sStat = "3PM"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 12 Then 'Three point %
                    sStat = "3P%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 13 Then 'FTA
                    sStat = "FTA"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 14 Then 'FTM
                    sStat = "FTM"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 15 Then 'Free Throw %
                    sStat = "FT%"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 16 Then 'Turnovers
                    sStat = "Turnovers"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 17 Then 'Efficiency per Game
                    sStat = "EFFPG"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 18 Then 'Double Doubles
                    sStat = "DD"
                    SortPlayerLeaders(sStat)
                ElseIf iCategoryChosen = 19 Then 'Triple Doubles
                    sStat = "TD"
                    SortPlayerLeaders(sStat)
                End If
            End If

            ' SortPlayerLeaders sets DummyStatsList to Nothing when it finishes, so it must be
            ' assigned again here before the row loop reads it. The mapping repeats the sort's: 0
            ' selects CurrentStatsList, 1 to 4 all select TourneyStatsList, and any other value
            ' leaves it Nothing.
            DummyStatsList = Nothing
            If iStatChoice = 0 Then
                DummyStatsList = CurrentStatsList
            ElseIf iStatChoice = 1 Then
                DummyStatsList = TourneyStatsList
            ElseIf iStatChoice = 2 Then
                DummyStatsList = TourneyStatsList
            ElseIf iStatChoice = 3 Then
                DummyStatsList = TourneyStatsList
            ElseIf iStatChoice = 4 Then
                DummyStatsList = TourneyStatsList
            End If

            ' The rank printed is the slot number i, so a slot whose ID converts to 0 is skipped
            ' without renumbering the rows after it.
            If lTotal > 0 Then
                For i = 1 To lTotal
                    If CDbl(sPlayerList(i)) <> 0 Then
                        sValue = ""

                        sRank = CStr(i) & "."
                        ' The display name has the form "First Last (POS, School)", using the
                        ' short position from ConvertPosition and the school of the player's team.
                        sName = PlayerList.Item(sPlayerList(i)).GetFirstName & " " & PlayerList.Item(sPlayerList(i)).GetLastName _
                            & " (" & ConvertPosition(PlayerList.Item(sPlayerList(i)).Position) & ", " & TeamList.Item(PlayerList.Item(sPlayerList(i)).TeamID).GetSchoolName & ")"
                        ' Stats are read from DummyStatsList using the same sPlayerList entry that
                        ' was used for PlayerList, so both lists are indexed by that ID here.
                        With DummyStatsList.Item(sPlayerList(i))
                            ' In per-game mode, sValue either comes from a stored per-game
                            ' property or is a total divided by G, with "0.0" shown when G is 0.
                            ' Percentages use three decimals, so 0.4567 shows as "0.457".
                            If iStatType = 0 Then
                                If iCategoryChosen = 0 Then 'Games
                                    sValue = .G
                                End If
                                If iCategoryChosen = 1 Then 'Minutes Per Game
                                    sValue = Format(.MPG, "0.0")
                                End If
                                If iCategoryChosen = 2 Then 'Points Per Game
                                    sValue = Format(.PPG, "0.0")
                                End If
                                If iCategoryChosen = 3 Then 'Assists per Game
                                    sValue = Format(.APG, "0.0")
                                End If
                                If iCategoryChosen = 4 Then 'Rebounds Per Game
                                    sValue = Format(.RPG, "0.0")
                                End If
                                If iCategoryChosen = 5 Then 'Blocks Per Game
                                    sValue = Format(.BPG, "0.0")
                                End If
                                If iCategoryChosen = 6 Then 'Steals Per Game
                                    sValue = Format(.SPG, "0.0")
                                End If
                                ' Example: 90 field-goal attempts over 6 games gives 90 / 6 =
                                ' 15.0, shown as "15.0".
                                If iCategoryChosen = 7 Then 'FGA per Game
                                    If .G > 0 Then
                                        sValue = Format(.FGA / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 8 Then 'FGM per Game
                                    If .G > 0 Then
                                        sValue = Format(.FGM / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 9 Then 'Field Goal %
                                    sValue = Format(.FGPct, "0.000")
                                End If
                                If iCategoryChosen = 10 Then 'Three point attempts per game
                                    If .G > 0 Then
                                        sValue = Format(.FG3PA / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 11 Then 'Three point made per game
                                    If .G > 0 Then
                                        sValue = Format(.FG3PM / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 12 Then 'Three point %
                                    sValue = Format(.FG3PPct, "0.000")
                                End If
                                If iCategoryChosen = 13 Then 'FTA Per Game
                                    If .G > 0 Then
                                        sValue = Format(.FTA / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 14 Then 'FTM Per Game
                                    If .G > 0 Then
                                        sValue = Format(.FTM / .G, "0.0")
                                    Else
                                        sValue = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 15 Then 'Free Throw %
                                    sValue = Format(.FTPct, "0.000")
                                End If
                                If iCategoryChosen = 16 Then 'Turnovers per Game
                                    sValue = Format(.TOPG, "0.0")
                                End If
                                ' Efficiency equals points, assists, rebounds, steals and blocks,
                                ' minus missed field goals, missed free throws and turnovers.
                                ' Example: 20+5+6+2+1+1 = 35; minus (15−8) = 7 missed shots, (4−3)
                                ' = 1 missed free throw and 3 turnovers gives 24; over 2 games
                                ' that is "12.0".
                                If iCategoryChosen = 17 Then 'Efficiency
                                    dValue = (.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers)
                                    If .G > 0 Then
                                        dValue /= .G
                                    Else
                                        dValue = 0
                                    End If
                                    sValue = Format(dValue, "0.0")
                                End If
                                If iCategoryChosen = 18 Then 'Double Doubles
                                    sValue = .DoubleDoubles
                                End If
                                If iCategoryChosen = 19 Then 'Triple Doubles
                                    sValue = .TripleDoubles
                                End If

                                ' A row for a player on the team coached by UserLoaded gets that
                                ' team's logo and a bold italic name. Coaches without a team
                                ' (TeamID 0 or below), and all other players, get the plain row.
                                If UserLoaded > 0 Then
                                    If PlayerList.Item(sPlayerList(i)).TeamID = CoachList.Item(UserLoaded).TeamID Then
                                        If CoachList.Item(UserLoaded).TeamID > 0 Then
                                            sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(i)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'><b><i>" & sName & "</i></b></a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                        Else
                                            sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'>" & sName & "</a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                        End If
                                    Else
                                        sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'>" & sName & "</a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                    End If
                                Else
                                    sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'>" & sName & "</a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                End If
                            Else
                                ' In totals mode, sValue holds raw counts; rebounds are offensive
                                ' plus defensive, and the percentages keep three decimals.
                                If iCategoryChosen = 0 Then 'Games
                                    sValue = .G
                                End If
                                If iCategoryChosen = 1 Then 'Minutes 
                                    sValue = .Minutes
                                End If
                                If iCategoryChosen = 2 Then 'Points
                                    sValue = .Points
                                End If
                                If iCategoryChosen = 3 Then 'Assists 
                                    sValue = .Assists
                                End If
                                If iCategoryChosen = 4 Then 'Rebounds
                                    sValue = .ORebs + .DRebs
                                End If
                                If iCategoryChosen = 5 Then 'Blocks
                                    sValue = .Blocks
                                End If
                                If iCategoryChosen = 6 Then 'Steals
                                    sValue = .Steals
                                End If
                                If iCategoryChosen = 7 Then 'FGA
                                    sValue = .FGA
                                End If
                                If iCategoryChosen = 8 Then 'FGM
                                    sValue = .FGM
                                End If
                                If iCategoryChosen = 9 Then 'Field Goal %
                                    sValue = Format(.FGPct, "0.000")
                                End If
                                If iCategoryChosen = 10 Then 'Three point attempts
                                    sValue = .FG3PA
                                End If
                                If iCategoryChosen = 11 Then 'Three point made
                                    sValue = .FG3PM
                                End If
                                If iCategoryChosen = 12 Then 'Three point %
                                    sValue = Format(.FG3PPct, "0.000")
                                End If
                                If iCategoryChosen = 13 Then 'FTA
                                    sValue = .FTA
                                End If
                                If iCategoryChosen = 14 Then 'FTM
                                    sValue = .FTM
                                End If
                                If iCategoryChosen = 15 Then 'Free Throw %
                                    sValue = Format(.FTPct, "0.000")
                                End If
                                If iCategoryChosen = 16 Then 'Turnovers
                                    sValue = .Turnovers
                                End If
                                If iCategoryChosen = 17 Then 'Efficiency per Game
                                    dValue = (.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers)
                                    If .G > 0 Then
                                        dValue /= .G
                                    Else
                                        dValue = 0
                                    End If
                                    sValue = Format(dValue, "0.0")
                                End If
                                If iCategoryChosen = 18 Then 'Double Doubles
                                    sValue = .DoubleDoubles
                                End If
                                If iCategoryChosen = 19 Then 'Triple Doubles
                                    sValue = .TripleDoubles
                                End If
                                ' Totals rows are written only when sValue is above 0, with the
                                ' string converted to a number for the comparison. A "0" or
                                ' "0.000" row is therefore dropped, while the per-game branch
                                ' above has no such check and lists zero values.
                                If sValue > 0 Then
                                    If UserLoaded > 0 AndAlso PlayerList.Item(sPlayerList(i)).TeamID = CoachList.Item(UserLoaded).TeamID Then
                                        If CoachList.Item(UserLoaded).TeamID > 0 Then
                                            sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(i)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'><b><i>" & sName & "</i></b></a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                        Else
                                            sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'>" & sName & "</a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                        End If
                                    Else
                                        sb.Append("<tr><td>" & sRank & "</td>" & "<td>" & "<a playerID = " & PlayerList.Item(sPlayerList(i)).PlayerID & " class ='player-link'>" & sName & "</a>" & "</td>" & "<td>" & sValue & "</td></tr>")
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next
            End If

            ' DummyStatsList is cleared again once the rows are built, leaving it Nothing as
            ' SortPlayerLeaders does.
            DummyStatsList = Nothing

            sb.Append("</tbody>")

        Else 'Team Leaders

            ' The offensive table shows the team's own shooting. In per-game mode it divides
            ' totals by games, taken as Wins plus Losses rather than a stored games count.
            If iCategoryChosen = 1 Then 'Offensive Stats
                sb.Append("<thead><tr><th>TEAM</th><th>PTS</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>PPS</th></tr></thead>")
                sb.Append("<tbody>")
                For i = 1 To TeamList.Count
                    If TeamList.Item(i).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                        With TeamStatsList.Item(i)
                            If iStatType = 0 Then
                                ' A team with no wins or losses still gets a row of zeros. This
                                ' keeps it listed and avoids dividing by a zero game count.
                                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                                    Dim iGP As Integer = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                                    ' This counts points from field goals only: threes count 3 and
                                    ' the other makes count 2. Example: 30 makes including 8
                                    ' threes gives 8×3 + 22×2 = 68.
                                    Dim shotsmade As Integer = ((.TeamFG3PM * 3) + ((.TeamFGM - .TeamFG3PM) * 2))
                                    Dim fgp As Double = 0
                                    Dim pps As Double = 0
                                    Dim tp As Double = 0
                                    Dim ftp As Double = 0
                                    ' Each ratio is computed only when its denominator is
                                    ' positive; otherwise it keeps the 0 it was declared with.
                                    If .TeamFGA > 0 Then
                                        fgp = .TeamFGM / .TeamFGA
                                        pps = shotsmade / .TeamFGA
                                    End If
                                    If .TeamFG3PA > 0 Then
                                        tp = .TeamFG3PM / .TeamFG3PA
                                    End If
                                    If .TeamFTA > 0 Then
                                        ftp = .TeamFTM / .TeamFTA
                                    End If
                                    ' The ".000" format drops the leading zero, so 0.4615 shows as
                                    ' ".462". Points per shot uses "0.0", so 68/65 = 1.046 shows
                                    ' as "1.0".
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & Format(.TeamPoints / iGP, "0.0") & "</td>" & "<td>" & Format(.TeamFGM / iGP, "0.0") & "</td>" &
                                              "<td>" & Format(.TeamFGA / iGP, "0.0") & "</td>" & "<td>" & Format(fgp, ".000") & "</td>" & "<td>" & Format(.TeamFG3PM / iGP, "0.0") & "</td>" &
                                                "<td>" & Format(.TeamFG3PA / iGP, "0.0") & "</td>" & "<td>" & Format(tp, ".000") & "</td>" & "<td>" & Format(.TeamFTM / iGP, "0.0") & "</td>" &
                                               "<td>" & Format(.TeamFTA / iGP, "0.0") & "</td>" & "<td>" & Format(ftp, ".000") & "</td>" & "<td>" & Format(pps, "0.0") & "</td></tr>")
                                Else
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                              "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                                "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                               "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td></tr>")
                                End If
                            Else
                                ' In totals mode, counts are printed raw while the percentages and
                                ' points per shot stay the same ratios. A team still needs at
                                ' least one win or loss to get a non-zero row.
                                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                                    Dim iGP As Integer = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                                    Dim shotsmade As Integer = ((.TeamFG3PM * 3) + ((.TeamFGM - .TeamFG3PM) * 2))
                                    Dim fgp As Double = 0
                                    Dim pps As Double = 0
                                    Dim tp As Double = 0
                                    Dim ftp As Double = 0
                                    If .TeamFGA > 0 Then
                                        fgp = .TeamFGM / .TeamFGA
                                        pps = shotsmade / .TeamFGA
                                    End If
                                    If .TeamFG3PA > 0 Then
                                        tp = .TeamFG3PM / .TeamFG3PA
                                    End If
                                    If .TeamFTA > 0 Then
                                        ftp = .TeamFTM / .TeamFTA
                                    End If
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & .TeamPoints & "</td>" & "<td>" & .TeamFGM & "</td>" &
                                              "<td>" & .TeamFGA & "</td>" & "<td>" & Format(fgp, ".000") & "</td>" & "<td>" & .TeamFG3PM & "</td>" &
                                                "<td>" & .TeamFG3PA & "</td>" & "<td>" & Format(tp, ".000") & "</td>" & "<td>" & .TeamFTM & "</td>" &
                                               "<td>" & .TeamFTA & "</td>" & "<td>" & Format(ftp, ".000") & "</td>" & "<td>" & Format(pps, "0.0") & "</td></tr>")
                                Else
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                              "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                                "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                               "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td></tr>")
                                End If
                            End If
                        End With
                    End If
                Next
            ElseIf iCategoryChosen = 2 Then 'Defensive Stats
                ' The defensive table uses the same column layout filled from the Opponent fields,
                ' i.e. what the team allowed. The per-game and zero-game rules are the same as in
                ' the offensive table.
                sb.Append("<thead><tr><th>TEAM</th><th>PTS</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>PPS</th></tr></thead>")
                sb.Append("<tbody>")
                For i = 1 To TeamList.Count
                    If TeamList.Item(i).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                        With TeamStatsList.Item(i)
                            If iStatType = 0 Then
                                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                                    Dim iGP As Integer = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                                    Dim shotsmade As Integer = ((.OpponentFG3PM * 3) + ((.OpponentFGM - .OpponentFG3PM) * 2))
                                    Dim fgp As Double = 0
                                    Dim pps As Double = 0
                                    Dim tp As Double = 0
                                    Dim ftp As Double = 0
                                    If .OpponentFGA > 0 Then
                                        fgp = .OpponentFGM / .OpponentFGA
                                        pps = shotsmade / .OpponentFGA
                                    End If
                                    If .OpponentFG3PA > 0 Then
                                        tp = .OpponentFG3PM / .OpponentFG3PA
                                    End If
                                    If .OpponentFTA > 0 Then
                                        ftp = .OpponentFTM / .OpponentFTA
                                    End If
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & Format(.OpponentPoints / iGP, "0.0") & "</td>" & "<td>" & Format(.OpponentFGM / iGP, "0.0") & "</td>" &
                                              "<td>" & Format(.OpponentFGA / iGP, "0.0") & "</td>" & "<td>" & Format(fgp, ".000") & "</td>" & "<td>" & Format(.OpponentFG3PM / iGP, "0.0") & "</td>" &
                                                "<td>" & Format(.OpponentFG3PA / iGP, "0.0") & "</td>" & "<td>" & Format(tp, ".000") & "</td>" & "<td>" & Format(.OpponentFTM / iGP, "0.0") & "</td>" &
                                               "<td>" & Format(.OpponentFTA / iGP, "0.0") & "</td>" & "<td>" & Format(ftp, ".000") & "</td>" & "<td>" & Format(pps, "0.0") & "</td></tr>")
                                Else
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                              "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                                "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                               "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td></tr>")
                                End If
                            Else
                                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                                    Dim iGP As Integer = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                                    Dim shotsmade As Integer = ((.OpponentFG3PM * 3) + ((.OpponentFGM - .OpponentFG3PM) * 2))
                                    Dim fgp As Double = 0
                                    Dim pps As Double = 0
                                    Dim tp As Double = 0
                                    Dim ftp As Double = 0
                                    If .OpponentFGA > 0 Then
                                        fgp = .OpponentFGM / .OpponentFGA
                                        pps = shotsmade / .OpponentFGA
                                    End If
                                    If .OpponentFG3PA > 0 Then
                                        tp = .OpponentFG3PM / .OpponentFG3PA
                                    End If
                                    If .OpponentFTA > 0 Then
                                        ftp = .OpponentFTM / .OpponentFTA
                                    End If
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & .OpponentPoints & "</td>" & "<td>" & .OpponentFGM & "</td>" &
                                              "<td>" & .OpponentFGA & "</td>" & "<td>" & Format(fgp, ".000") & "</td>" & "<td>" & .OpponentFG3PM & "</td>" &
                                                "<td>" & .OpponentFG3PA & "</td>" & "<td>" & Format(tp, ".000") & "</td>" & "<td>" & .OpponentFTM & "</td>" &
                                               "<td>" & .OpponentFTA & "</td>" & "<td>" & Format(ftp, ".000") & "</td>" & "<td>" & Format(pps, "0.0") & "</td></tr>")
                                Else
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                              "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                                "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td>" &
                                               "<td>0.0</td>" & "<td>.000</td>" & "<td>0.0</td></tr>")
                                End If
                            End If
                        End With
                    End If
                Next
            ElseIf iCategoryChosen = 3 Then 'Misc Stats
                ' The misc table pairs each team stat with the opponent's. Total rebounds are
                ' offensive plus defensive for each side.
                sb.Append("<thead><tr><th>TEAM</th><th>TEAM AST</th><th>OPP AST</th><th>TEAM ORB</th><th>OPP ORB</th><th>TEAM REB</th><th>OPP REB</th><th>TEAM STL</th><th>OPP STL</th><th>TEAM BLK</th><th>OPP BLK</th><th>TEAM TOV</th><th>OPP TOV</th></tr></thead>")
                sb.Append("<tbody>")
                For i = 1 To TeamList.Count
                    If TeamList.Item(i).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                        With TeamStatsList.Item(i)
                            If iStatType = 0 Then
                                ' Per-game values divide by Wins plus Losses. Teams with no games
                                ' get twelve zero cells to match the twelve stat columns.
                                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                                    Dim iGP As Integer = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & Format(.TeamAssists / iGP, "0.0") & "</td>" & "<td>" & Format(.OpponentAssists / iGP, "0.0") & "</td>" &
                                              "<td>" & Format(.TeamOffRebounds / iGP, "0.0") & "</td>" & "<td>" & Format(.OpponentOffRebounds / iGP, "0.0") & "</td>" & "<td>" & Format((.TeamOffRebounds + .TeamDefRebounds) / iGP, "0.0") & "</td>" &
                                                "<td>" & Format((.OpponentOffRebounds + .OpponentDefRebounds) / iGP, "0.0") & "</td>" & "<td>" & Format(.TeamSteals / iGP, "0.0") & "</td>" & "<td>" & Format(.OpponentSteals / iGP, "0.0") & "</td>" &
                                               "<td>" & Format(.TeamBlocks / iGP, "0.0") & "</td>" & "<td>" & Format(.OpponentBlocks / iGP, "0.0") & "</td>" & "<td>" & Format(.TeamTurnovers / iGP, "0.0") & "</td><td>" & Format(.OpponentTurnovers / iGP, "0.0") & "</td></tr>")
                                Else
                                    sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                              "<td>0.0</td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                                "<td>0.0</td>" & "<td>0.0</td>" & "<td>0.0</td>" &
                                               "<td>0.0</td>" & "<td>0.0</td>" & "<td>0.0</td><td>0.0</td></tr>")
                                End If
                            Else
                                ' In totals mode there is no games check, because nothing here
                                ' divides by games, so teams with no games print their raw counts.
                                sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & .TeamAssists & "</td>" & "<td>" & .OpponentAssists & "</td>" &
                                              "<td>" & .TeamOffRebounds & "</td>" & "<td>" & .OpponentOffRebounds & "</td>" & "<td>" & (.TeamOffRebounds + .TeamDefRebounds) & "</td>" &
                                                "<td>" & (.OpponentOffRebounds + .OpponentDefRebounds) & "</td>" & "<td>" & .TeamSteals & "</td>" & "<td>" & .OpponentSteals & "</td>" &
                                               "<td>" & .TeamBlocks & "</td>" & "<td>" & .OpponentBlocks & "</td>" & "<td>" & .TeamTurnovers & "</td><td>" & .OpponentTurnovers & "</td></tr>")
                            End If
                        End With
                    End If
                Next
            Else 'Advanced Stats
                sb.Append("<thead><tr><th>TEAM</th><th>TEMPO</th><th>OEFF</th><th>OEFG%</th><th>OTO%</th><th>OR%</th><th>OFTRATE</th><th>DEFF</th><th>DEFG%</th><th>DTO%</th><th>DR%</th><th>DFTRATE</th></tr></thead>")
                sb.Append("<tbody>")
                ' These are declared once outside the loop. Every row assigns all of them in one
                ' branch or the other, so no value carries over from the previous team.
                Dim dPoss, teamtempo, teamoeff, teamefg, teamto, teamor, teamftr, teamdeff, teamdefefg, teamdefto, teamdefr, teamdefftr As Double
                For i = 1 To TeamList.Count
                    If TeamList.Item(i).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                        With TeamStatsList.Item(i)
                            ' Advanced rates divide by the stored TeamG, not by Wins plus Losses,
                            ' so this table can count games differently from the other three.
                            If .TeamG > 0 Then
                                ' Estimated possessions per game: FGA minus offensive rebounds,
                                ' plus turnovers, plus 0.475 per free-throw attempt. Example for
                                ' one game: 60−10+12+0.475×20 = 71.5.
                                dPoss = (((.TeamFGA - .TeamOffRebounds) + .TeamTurnovers) + (.TeamFTA * 0.475)) / .TeamG
                                ' teamdefto briefly holds the opponent's possessions per game. It
                                ' is overwritten further down with the defensive turnover rate, so
                                ' tempo must be computed before that happens.
                                teamdefto = (((.OpponentFGA - .OpponentOffRebounds) + .OpponentTurnovers) + (.OpponentFTA * 0.475)) / .TeamG
                                ' Tempo is the average of the two possession estimates; for
                                ' example, (71.5 + 68.5) / 2 = 70.0.
                                teamtempo = ((dPoss + teamdefto) / 2)
                                ' Offensive efficiency is points per 100 possessions: 77 points at
                                ' a tempo of 70 gives 77/70×100 = 110.0.
                                teamoeff = (.TeamPoints / .TeamG) / teamtempo * 100
                                ' Effective field-goal percentage counts a made three as 1.5
                                ' makes. For example, (26 + 0.5×8)/60×100 = 50.0.
                                teamefg = (.TeamFGM + (0.5 * .TeamFG3PM)) / .TeamFGA * 100
                                ' Turnover percentage divides turnovers by FGA plus 0.44 per
                                ' free-throw attempt plus turnovers. For example,
                                ' 12/(60+8.8+12)×100 = 14.9.
                                teamto = .TeamTurnovers / (.TeamFGA + (.TeamFTA * 0.44) + .TeamTurnovers) * 100
                                ' Offensive rebound percentage is own offensive boards over those
                                ' boards plus the opponent's defensive boards. For example,
                                ' 10/(10+25)×100 = 28.6.
                                teamor = (.TeamOffRebounds / (.TeamOffRebounds + .OpponentDefRebounds)) * 100
                                ' Free-throw rate is attempts per 100 field-goal attempts:
                                ' 20/60×100 = 33.3.
                                teamftr = (.TeamFTA / .TeamFGA) * 100

                                ' The defensive numbers mirror the offensive ones with opponent
                                ' fields. Defensive efficiency divides by the same shared tempo.
                                teamdeff = (.OpponentPoints / .TeamG) / teamtempo * 100
                                teamdefefg = (.OpponentFGM + (0.5 * .OpponentFG3PM)) / .OpponentFGA * 100
                                teamdefto = .OpponentTurnovers / (.OpponentFGA + (.OpponentFTA * 0.44) + .OpponentTurnovers) * 100
                                ' Defensive rebound percentage is own defensive boards over those
                                ' boards plus the opponent's offensive boards.
                                teamdefr = (.TeamDefRebounds / (.TeamDefRebounds + .OpponentOffRebounds)) * 100
                                teamdefftr = (.OpponentFTA / .OpponentFGA) * 100
                            Else
                                ' When TeamG is 0, every rate is set to 0, so the row still prints
                                ' as "0.0" across the board.
                                teamtempo = 0
                                teamoeff = 0
                                teamdeff = 0
                                teamefg = 0
                                teamdefefg = 0
                                teamto = 0
                                teamdefto = 0
                                teamor = 0
                                teamdefr = 0
                                teamftr = 0
                                teamdefftr = 0
                            End If
                        End With

                        ' One row is written per team in the selected conference, with every rate
                        ' printed to one decimal.
                        sb.Append("<tr><td>" & "<image src='disk://graphics/logos/" & TeamList.Item(i).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" & TeamList.Item(i).GetSchoolName & "</a></td>" & "<td>" & Format(teamtempo, "0.0") & "</td>" & "<td>" & Format(teamoeff, "0.0") & "</td>" & "<td>" & Format(teamefg, "0.0") & "</td>" &
                                      "<td>" & Format(teamto, "0.0") & "</td>" & "<td>" & Format(teamor, "0.0") & "</td>" &
                                        "<td>" & Format(teamftr, "0.0") & "</td>" & "<td>" & Format(teamdeff, "0.0") & "</td>" & "<td>" & Format(teamdefefg, "0.0") & "</td>" &
                                       "<td>" & Format(teamdefto, "0.0") & "</td>" & "<td>" & Format(teamdefr, "0.0") & "</td>" & "<td>" & Format(teamdefftr, "0.0") & "</td></tr>")

                    End If
                Next
            End If

            sb.Append("</tbody>")

        End If

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Ranks players for one stat key. Each PlayerList index passes conference, position,
    ''' experience and time-frame filters and a stat-specific qualifier. It is then added to a
    ''' clsSortedList as PlayerID with a formatted value; the list is sorted and copied in reverse
    ''' into sPlayerList. The same index i is used for PlayerList, CurrentStatsList and
    ''' TourneyStatsList.
    ''' </summary>
    Sub SortPlayerLeaders(ByRef sType As String)
        Dim i, j As Integer
        Dim dTotal As Double
        Dim cPlayers As New clsSortedList
        Dim isValid As Boolean

        ' Both containers are emptied first, so IDs from an earlier ranking cannot remain in slots
        ' past the new results.
        Array.Clear(sPlayerList, 0, sPlayerList.Length)
        cPlayers.Clear()

        For i = 1 To PlayerList.Count
            ' Players with TeamID 0 are skipped outright. For the whole league, any other TeamID
            ' passes. For a single conference, the TeamID must be positive and that team's
            ' ConferenceID must match.
            If PlayerList.Item(i).TeamID <> 0 Then
                If iConfLeaders = 0 Then
                    isValid = True
                Else
                    If PlayerList.Item(i).TeamID > 0 Then
                        If TeamList.Item(PlayerList.Item(i).TeamID).ConferenceID = iConfLeaders Then
                            isValid = True
                        Else
                            isValid = False
                        End If
                    Else
                        isValid = False
                    End If
                End If
                If isValid = True Then
                    ' Position filter: 1 drops positions above 2, 2 keeps only 3 and 4, and any
                    ' other non-zero value drops positions below 5.
                    If iPosFilter = 0 Then 'ignore filter position
                    ElseIf iPosFilter = 1 Then 'guards only
                        If PlayerList.Item(i).Position > 2 Then
                            Continue For
                        End If
                    ElseIf iPosFilter = 2 Then 'forwards only
                        If PlayerList.Item(i).Position < 3 Or PlayerList.Item(i).Position > 4 Then
                            Continue For
                        End If
                    Else 'centers only
                        If PlayerList.Item(i).Position < 5 Then
                            Continue For
                        End If
                    End If

                    ' Experience filter: a player with Experience below 4 must equal iYearFilter
                    ' exactly. A player with Experience 4 or more is kept only when iYearFilter is
                    ' 4 or more. For example, filter 2 keeps only Experience 2, and filter 4 keeps
                    ' only Experience 4 and up.
                    If iYearFilter = 0 Then 'ignore filter year
                    ElseIf PlayerList.Item(i).Experience < 4 Then 'individual year filter
                        If PlayerList.Item(i).Experience <> iYearFilter Then
                            Continue For
                        End If
                    Else 'Seniors
                        If iYearFilter < 4 Then
                            Continue For
                        End If
                    End If

                    ' Rows with zero games are skipped. The tournament choices also require the
                    ' row's TournamentID to equal iStatChoice, so a player whose tourney row
                    ' belongs to another tournament is left out.
                    If iStatChoice = 0 Then 'Current Year
                        If CurrentStatsList.Item(i).G = 0 Then
                            Continue For
                        End If
                    ElseIf iStatChoice = 1 Then 'Main Tourn
                        If TourneyStatsList.Item(i).G = 0 Or TourneyStatsList.Item(i).TournamentID <> 1 Then
                            Continue For
                        End If
                    ElseIf iStatChoice = 2 Then 'Second Tourn
                        If TourneyStatsList.Item(i).G = 0 Or TourneyStatsList.Item(i).TournamentID <> 2 Then
                            Continue For
                        End If
                    ElseIf iStatChoice = 3 Then 'Third Tourn
                        If TourneyStatsList.Item(i).G = 0 Or TourneyStatsList.Item(i).TournamentID <> 3 Then
                            Continue For
                        End If
                    ElseIf iStatChoice = 4 Then 'Fourth Tourn
                        If TourneyStatsList.Item(i).G = 0 Or TourneyStatsList.Item(i).TournamentID <> 4 Then
                            Continue For
                        End If
                    End If
                    ' DummyStatsList is pointed at the list chosen by iStatChoice for each player
                    ' that reaches this step.
                    DummyStatsList = Nothing
                    If iStatChoice = 0 Then
                        DummyStatsList = CurrentStatsList
                    ElseIf iStatChoice = 1 Then
                        DummyStatsList = TourneyStatsList
                    ElseIf iStatChoice = 2 Then
                        DummyStatsList = TourneyStatsList
                    ElseIf iStatChoice = 3 Then
                        DummyStatsList = TourneyStatsList
                    ElseIf iStatChoice = 4 Then
                        DummyStatsList = TourneyStatsList
                    End If

                    ' Each key stores a zero-padded value of fixed width, for example 7 games as
                    ' "07" or 7.5 points per game as "07.5". Compared as text, "0099" and "0100"
                    ' then order the same way as the numbers, as long as the values fit the width.
                    With DummyStatsList.Item(i)
                        If sType = "Games" Then
                            cPlayers.Add(.PlayerID, Format(.G, "00"))
                        ElseIf sType = "Minutes" Then
                            cPlayers.Add(.PlayerID, Format(.Minutes, "0000"))
                        ElseIf sType = "Points" Then
                            cPlayers.Add(.PlayerID, Format(.Points, "0000"))
                        ElseIf sType = "Assists" Then
                            cPlayers.Add(.PlayerID, Format(.Assists, "0000"))
                        ElseIf sType = "Rebounds" Then
                            cPlayers.Add(.PlayerID, Format(.ORebs + .DRebs, "0000"))
                        ElseIf sType = "Blocks" Then
                            cPlayers.Add(.PlayerID, Format(.Blocks, "000"))
                        ElseIf sType = "Steals" Then
                            cPlayers.Add(.PlayerID, Format(.Steals, "000"))
                        ElseIf sType = "FGA" Then
                            cPlayers.Add(.PlayerID, Format(.FGA, "0000"))
                        ElseIf sType = "FGM" Then
                            cPlayers.Add(.PlayerID, Format(.FGM, "0000"))
                        ElseIf sType = "3PA" Then
                            cPlayers.Add(.PlayerID, Format(.FG3PA, "0000"))
                        ElseIf sType = "3PM" Then
                            cPlayers.Add(.PlayerID, Format(.FG3PM, "0000"))
                        ElseIf sType = "FTA" Then
                            cPlayers.Add(.PlayerID, Format(.FTA, "0000"))
                        ElseIf sType = "FTM" Then
                            cPlayers.Add(.PlayerID, Format(.FTM, "0000"))
                        ElseIf sType = "Turnovers" Then
                            ' Turnover rankings, both totals and TOPG, only include players
                            ' averaging more than 10 minutes per game.
                            If .MPG > 10 Then
                                cPlayers.Add(.PlayerID, Format(.Turnovers, "000"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "EFF" Then
                            ' Same efficiency formula as the table, taken as a season total. Only
                            ' positive totals are added.
                            dTotal = (.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers)
                            If dTotal > 0 Then
                                cPlayers.Add(.PlayerID, Format(dTotal, "0000"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "DD" Then
                            ' Double-double and triple-double rankings only include players with
                            ' at least one.
                            If .DoubleDoubles > 0 Then
                                cPlayers.Add(.PlayerID, Format(.DoubleDoubles, "00"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "TD" Then
                            If .TripleDoubles > 0 Then
                                cPlayers.Add(.PlayerID, Format(.TripleDoubles, "00"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "MPG" Then
                            cPlayers.Add(.PlayerID, Format(.MPG, "00.0"))
                        ElseIf sType = "PPG" Then
                            cPlayers.Add(.PlayerID, Format(.PPG, "00.0"))
                        ElseIf sType = "APG" Then
                            cPlayers.Add(.PlayerID, Format(.APG, "00.0"))
                        ElseIf sType = "RPG" Then
                            cPlayers.Add(.PlayerID, Format(.RPG, "00.0"))
                        ElseIf sType = "BPG" Then
                            cPlayers.Add(.PlayerID, Format(.BPG, "00.0"))
                        ElseIf sType = "SPG" Then
                            cPlayers.Add(.PlayerID, Format(.SPG, "00.0"))
                        ElseIf sType = "FG%" Then
                            ' Field-goal percentage requires makes of at least 3.5 per team game,
                            ' with team games taken as Wins plus Losses. For example, a 10–5 team
                            ' needs 52.5, so 53 makes.
                            If .FGM >= (TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Losses) * 3.5 Then
                                cPlayers.Add(.PlayerID, Format(.FGPct, "0.000"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "3P%" Then
                            ' Three-point percentage requires at least one made three per team
                            ' game, counted as Wins plus Losses.
                            If .FG3PM >= (TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Losses) Then
                                cPlayers.Add(.PlayerID, Format(.FG3PPct, "0.000"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "FT%" Then
                            ' Free-throw percentage requires at least two made free throws per
                            ' team game; for example, a 12–8 team needs 40.
                            If .FTM >= 2 * (TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(i).TeamID)).Losses) Then
                                cPlayers.Add(.PlayerID, Format(.FTPct, "0.000"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "TOPG" Then
                            If .MPG > 10 Then
                                cPlayers.Add(.PlayerID, Format(.TOPG, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "FGAPG" Then
                            ' Per-game shooting keys divide totals by G, and players with no games
                            ' are skipped so there is no zero divisor.
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FGA / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "FGMPG" Then
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FGM / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "3PAPG" Then
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FG3PA / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "3PMPG" Then
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FG3PM / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "FTAPG" Then
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FTA / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "FTMPG" Then
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(.FTM / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        ElseIf sType = "EFFPG" Then
                            ' Efficiency per game divides the total by G. For example, a total of
                            ' 24 over 2 games is stored as "12.0".
                            dTotal = (.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers)
                            If .G > 0 Then
                                cPlayers.Add(.PlayerID, Format(dTotal / .G, "00.0"))
                            Else
                                Continue For
                            End If
                        End If
                    End With
                    ' lTotal grows once for every player that reaches this point. Players removed
                    ' by any Continue For above are not counted.
                    lTotal += 1
                End If
            End If
        Next

        ' The shared list is cleared once the scan is done. loadLeaders therefore reassigns it
        ' before building rows.
        DummyStatsList = Nothing

        ' Lets pending window messages be processed between the scan and the sort.
        Application.DoEvents()

        'Sort the arrays
        cPlayers.Sort()

        ' Copying starts from cPlayers.Count and works downward, so slot 1 receives the last item
        ' of the sorted list and later slots receive the ones before it. The loop runs over all
        ' 6000 slots, decrementing j each time.
        j = cPlayers.Count
        For i = 1 To 6000
            sPlayerList(i) = cPlayers.Item(j)
            j -= 1
        Next
    End Sub

    ''' <summary>
    ''' Picks the top player for points, assists, rebounds, blocks and steals per game among players
    ''' with a positive TeamID in the selected conference. It always reads CurrentStatsList,
    ''' whatever iStatChoice holds.
    ''' </summary>
    Private Sub GetLeagueLeaders()
        Dim i As Integer

        ' Every slot is reset so leaders from an earlier conference do not remain. Starting from 0
        ' also means a player needs a value above 0 to claim a slot.
        For i = 1 To 5
            iLeaders(i) = 0
            dLeaders(i) = 0
        Next

        Dim bValid As Boolean

        For i = 1 To PlayerList.Count
            bValid = False
            If PlayerList.Item(i).TeamID > 0 Then
                If TeamList.Item(PlayerList.Item(i).TeamID).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                    bValid = True
                End If
            End If
            If bValid = True Then
                ' The comparison is strictly greater-than, so ties keep the earlier index. For
                ' example, 18.2 at index 4 and then 18.2 at index 9 leaves index 4 as the leader.
                If CurrentStatsList.Item(i).PPG > dLeaders(1) Then
                    dLeaders(1) = CurrentStatsList.Item(i).PPG
                    iLeaders(1) = i
                End If
                If CurrentStatsList.Item(i).APG > dLeaders(2) Then
                    dLeaders(2) = CurrentStatsList.Item(i).APG
                    iLeaders(2) = i
                End If
                If CurrentStatsList.Item(i).RPG > dLeaders(3) Then
                    dLeaders(3) = CurrentStatsList.Item(i).RPG
                    iLeaders(3) = i
                End If
                If CurrentStatsList.Item(i).BPG > dLeaders(4) Then
                    dLeaders(4) = CurrentStatsList.Item(i).BPG
                    iLeaders(4) = i
                End If
                If CurrentStatsList.Item(i).SPG > dLeaders(5) Then
                    dLeaders(5) = CurrentStatsList.Item(i).SPG
                    iLeaders(5) = i
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the top team per game in the same five stats, counting games as Wins plus Losses.
    ''' Teams with no games are skipped, which also avoids a zero divisor.
    ''' </summary>
    Private Sub GetTeamLeaders()
        Dim i As Integer

        For i = 1 To 5
            iLeaders(i) = 0
            dLeaders(i) = 0
        Next

        Dim iGP As Integer

        For i = 1 To TeamList.Count
            If TeamList.Item(i).ConferenceID = iConfLeaders Or iConfLeaders = 0 Then
                If (TeamList.Item(i).Wins + TeamList.Item(i).Losses) > 0 Then
                    With TeamStatsList.Item(i)
                        iGP = (TeamList.Item(i).Wins + TeamList.Item(i).Losses)
                        ' Example: 1500 points over a 20–5 record gives 1500/25 = 60.0, which
                        ' replaces the slot only if it is strictly greater than the current value.
                        If (.TeamPoints / iGP) > dLeaders(1) Then
                            dLeaders(1) = .TeamPoints / iGP
                            iLeaders(1) = i
                        End If
                        If (.TeamAssists / iGP) > dLeaders(2) Then
                            dLeaders(2) = .TeamAssists / iGP
                            iLeaders(2) = i
                        End If
                        ' Team rebounds combine defensive and offensive boards before dividing by
                        ' games.
                        If ((.TeamDefRebounds + .TeamOffRebounds) / iGP) > dLeaders(3) Then
                            dLeaders(3) = (.TeamDefRebounds + .TeamOffRebounds) / iGP
                            iLeaders(3) = i
                        End If
                        If (.TeamBlocks / iGP) > dLeaders(4) Then
                            dLeaders(4) = .TeamBlocks / iGP
                            iLeaders(4) = i
                        End If
                        If (.TeamSteals / iGP) > dLeaders(5) Then
                            dLeaders(5) = .TeamSteals / iGP
                            iLeaders(5) = i
                        End If
                    End With
                End If
            End If
        Next

        DummyStatsList = Nothing
    End Sub

End Class
