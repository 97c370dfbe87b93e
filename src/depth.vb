' Serves the page where a basketball team's rotation is shown and edited. The rotation has two
' parts, a 15-slot depth chart and a substitution matrix of five positions by 22 two-minute slots
' (20 for regulation, 2 for extra time), and both live on the loaded team's TeamList entry.
' OnLoadEnd and returnItems work out bAllowCoach, which the swap and player-edit handlers read
' later, so one of them must run first or the field stays False and edits are refused.
' loadShowDepth renders the table from the stored chart and matrix, while the other load handlers
' change them by hand, by lock, restore or clear, through CRosterSetup, or by generating a matrix
' from requested minutes. Two further handlers turn TeamStatsList lineup records into statistics
' tables.
Imports ElectricUI
Imports System.Web
Imports System.Text
Imports System.Convert
Imports Microsoft.VisualBasic
Imports System.Object

Public Class depth
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Team color as an HTML string, filled on the first returnItems call and then kept for the
    ''' life of this page object, so the OLE conversion runs only once.
    ''' </summary>
    Private sColor As String
    ''' <summary>
    ''' Whether the viewer may edit; set by OnLoadEnd and again by returnItems. loadSwapDepth,
    ''' loadSwapMatrix, loadPlayerEdit, loadUpdatePlayerPos and loadUpdatePlayerSubOut do nothing,
    ''' or report no swap, while it is False.
    ''' </summary>
    Private bAllowCoach As Boolean

    ''' <summary>
    ''' Put back to zero each time loadShowDepth renders the table.
    ''' </summary>
    Private iDepthSwap1 As Integer
    Private iDepthSwap2 As Integer

    Private intPIDs(15) As Integer
    Private intPos(15) As Integer
    Private CurrentID As Integer

    ''' <summary>
    ''' Runs before the page content loads and registers this page as the active form.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The old sActiveForm must be copied before it is overwritten, or sLastForm would end up
        ' holding "Depth" instead of the form the user came from.
        sLastForm = sActiveForm
        sActiveForm = "Depth"
        ' UseCardOrder is switched on here, and loadShowDepth fills CardOrder one entry per depth
        ' slot.
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    ''' <summary>
    ''' Fills the window header with the league logo or name and the text for today, then settles
    ''' coach rights for this page view.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeagueLogo As String
        Dim sLeagueName As String = League.GetLeagueName

        ' The image tag is built only when the logo file is present on disk, so a league without a
        ' logo shows its plain name instead of a broken image.
        If fileExists(League.GetLogoPath + "assn/" + League.GetLeagueLogoPath) = True Then
            sLeagueLogo = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" + League.GetLeagueLogoPath + "> " + sLeagueName
            webui.setCenterWindowRegion(sLeagueLogo)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        ' The right-hand region shows whatever GetToday returns, unchanged.
        Dim sConfDivn As String = GetToday()
        webui.setRightWindowRegion(sConfDivn)

        ' Rights rule: UserLoaded 0 grants editing outright; otherwise only the user whose ID
        ' matches coach 1 of the loaded team may edit, and everyone else may only view. The team
        ' lookup happens only when UserLoaded is not 0.
        If UserLoaded = 0 Then 'admin mode
            bAllowCoach = True
        ElseIf TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then 'coach logged in
            bAllowCoach = True
        Else 'spectator or CPU team
            bAllowCoach = False
        End If

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' The page's background image is one fixed resource from the app.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds markup for two menu items carrying data-value 1 and 2, each with an icon and a label.
    ''' </summary>
    Private Function getOptions()

        Dim noptions As New StringBuilder

        noptions.Append("<div Class='item' data-value='1'><i class='keyboard icon'></i>Lineup Tracking</div>") '1
        noptions.Append("<div Class='item' data-value='2'><i class='dice four icon'></i>Lineup Tracking - Four Factors</div>") '2

        Return noptions.ToString

    End Function

    ''' <summary>
    ''' Gives the page its startup settings as a dictionary with the keys allowcoach and color.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim jP As New Dictionary(Of String, Object)

        ' Empty, a single space or Nothing all count as unset, so the color is computed once and
        ' then reused. A team PrimeColor stored as an OLE color value becomes an HTML "#RRGGBB"
        ' string; with no team loaded (TeamLoaded 0 or less) black is used.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' Same rule as in OnLoadEnd, applied again here so the flag sent to the page matches the
        ' one the edit handlers will check.
        If UserLoaded = 0 Then 'admin mode
            bAllowCoach = True
        ElseIf TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then 'coach logged in
            bAllowCoach = True
        Else 'spectator or CPU team
            bAllowCoach = False
        End If

        jP.Add("allowcoach", bAllowCoach)
        jP.Add("color", sColor)

        returnItems = jP

    End Function

    ''' <summary>
    ''' Builds the thead and tbody HTML for the depth table, with one row per depth slot 1 to 15 and
    ''' a closing status row. Each row has a pid cell, a drag cell whose data-sort is the slot
    ''' number, the name cell, 22 matrix cells and a minutes cell, 26 cells in all. That matches the
    ''' 26 cells of the second header row, where OT and the trash column sit over matrix slots 21
    ''' and 22.
    ''' </summary>
    Function loadShowDepth(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sDepth As New StringBuilder

        ' CardOrder is cleared first so that slots now empty do not keep an ID from an earlier
        ' render; the loop writes the filled slots again.
        ClearCardOrder()

        iDepthSwap1 = 0
        iDepthSwap2 = 0

        ' The rows below read the chart and matrix through DummyTeamList, which is set to TeamList
        ' here.
        DummyTeamList = Nothing
        DummyTeamList = TeamList

        '------------------------------------------------------------------------------
        'HEADERS
        '------------------------------------------------------------------------------
        sDepth.Append("<thead><tr align='center'><th colspan='1'></th><th colspan='1'></th><th colspan='1'></th><th colspan='10'>1st Half</th><th colspan='10'>2nd Half</th><th colspan='2'>Extra</th><th colspan='1'></th></tr><tr align='center'><th>pid</th><th></th><th style='text-align:left'>PLAYER</th><th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th><th>14</th><th>16</th><th>18</th><th>20</th><th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th><th>14</th><th>16</th><th>18</th><th>20</th><th>OT</th><th><i class='trash alternate icon'></i></th><th>MP</th></tr></thead>")

        sDepth.Append("<tbody>")

        Dim iD, iP As Integer
        Dim sIcons, sp As String
        Dim sPos As String
        Dim sRating, sName As String
        Dim bDisable As Boolean
        Dim MP As Integer

        'ROSTER
        For iP = 1 To 15
            ' A depth slot holds a player ID; 0 or below means the slot is empty, and it gets the
            ' disabled "empty" row further down.
            If DummyTeamList.Item(League.TeamLoaded).GetDepthChart(iP) > 0 Then 'player on roster

                sIcons = "<i class='arrows alternate icon'></i>"

                With PlayerList.Item(DummyTeamList.Item(League.TeamLoaded).GetDepthChart(iP))

                    ' CardOrder is indexed by depth slot, so CardOrder(3) is the player in slot 3.
                    CardOrder(iP) = .PlayerID

                    sRating = GetRatingSmallStarCode(GetRating(.PlayerID))

                    sPos = ""

                    ' Active players get full rows with matrix labels; redshirted players get a
                    ' greyed row with no matrix labels or minutes.
                    If .Redshirt = False Then

                        ' The short name is the first initial plus the last name, for example "J
                        ' Smith".
                        sName = Trim(Mid(.GetFirstName, 1, 1)) + " " + .GetLastName

                        ' InjuryID above 0 marks a current injury. IDs below 55 take the injured
                        ' icon and IDs of 55 or more take the slash icon, both with a tooltip
                        ' giving the injury name, the days, and either a percentage or OUT.
                        If .InjuryID > 0 Then
                            If .InjuryID < 55 Then
                                ' For InjuryCode 4 or less the tooltip shows a percentage built as
                                ' Int(EffEndurance / 2) + Int(EffScoring / 2). For example,
                                ' EffEndurance 25 and EffScoring 15 give 12 + 7 = 19, shown as
                                ' "19% - 3 days" when TimeInjured is 3.
                                If InjuryList.Item(.InjuryID).InjuryCode <= 4 Then 'day-to-day
                                    sName = ("<div data-tooltip='" + InjuryList.Item(.InjuryID).GetInjuryName + " (" + CStr(Int(100.0 * (InjuryList.Item(.InjuryID).EffEndurance / 100.0) / 2.0) + Int(InjuryList.Item(.InjuryID).EffScoring / 2.0)) + "% - " + CStr(.TimeInjured) + " days)' data-position='top left' data-inverted=''>" + sName + "<i> (#" + CStr(.JerseyNum) + " - " + ConvertPosition(.Position) + ")</i> <i class='user injured red icon'></i></a>&nbsp;&nbsp;&nbsp; " + sRating + "</div>")
                                ElseIf (CDbl(.TimeInjured) / CDbl(.InjuryLength)) >= 0.1 Then 'out more than 10% of injury
                                    sName = ("<div data-tooltip='" + InjuryList.Item(.InjuryID).GetInjuryName + " (OUT - " + CStr(.TimeInjured) + " days)' data-position='top left' data-inverted=''>" + sName + "<i> (#" + CStr(.JerseyNum) + " - " + ConvertPosition(.Position) + ")</i> <i class='user injured red icon'></i></a>&nbsp;&nbsp;&nbsp; " + sRating + "</div>")
                                Else 'out less than 10% of injury
                                    sName = ("<div data-tooltip='" + InjuryList.Item(.InjuryID).GetInjuryName + " (" + CStr(Int(100.0 * (InjuryList.Item(.InjuryID).EffEndurance / 100.0) / 2.0) + Int(InjuryList.Item(.InjuryID).EffScoring / 2.0)) + "% - " + CStr(.TimeInjured) + " days)' data-position='top left' data-inverted=''>" + sName + "<i> (#" + CStr(.JerseyNum) + " - " + ConvertPosition(.Position) + ")</i> <i class='user injured red icon'></i></a>&nbsp;&nbsp;&nbsp; " + sRating + "</div>")
                                End If
                            Else 'scouted
                                sName = ("<div data-tooltip='" + InjuryList.Item(.InjuryID).GetInjuryName + " (" + CStr(Int(100.0 * (InjuryList.Item(.InjuryID).EffEndurance / 100.0) / 2.0) + Int(InjuryList.Item(.InjuryID).EffScoring / 2.0)) + "% - " + CStr(.TimeInjured) + " days)' data-position='top left' data-inverted=''>" + sName + "<i> (#" + CStr(.JerseyNum) + " - " + ConvertPosition(.Position) + ")</i> <i class='user alternate slash red icon'></i></a>&nbsp;&nbsp;&nbsp; " + sRating + "</div>")
                            End If
                        Else
                            ' The </a> in each name variant closes the player-link anchor that the
                            ' row markup opens just before sName.
                            sName = (sName + "<i> (#" + CStr(.JerseyNum) + " - " + ConvertPosition(.Position) + ")</i></a>&nbsp;&nbsp;&nbsp; " + sRating)
                        End If

                        ' Minutes come from the regulation slots only; see GetMatrixMinutes.
                        MP = GetMatrixMinutes(.PlayerID)

                        ' Both branches build the same 22 matrix cells. The coach row differs only
                        ' in that its drag cell carries class 'selectable'.
                        If bAllowCoach = True Then 'coach
                            'MATRIX 1st and 2nd half
                            For iD = 1 To 20
                                ' Positions are tested PG to C and the first match wins, so a
                                ' player listed at two positions in the same slot shows only the
                                ' earlier label.
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, iD) = .PlayerID Then 'PG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, iD) = .PlayerID Then 'SG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, iD) = .PlayerID Then 'SF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, iD) = .PlayerID Then 'PF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, iD) = .PlayerID Then 'C
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny violet label'>C</div></td>"
                                Else
                                    sPos = sPos + "<td class='selectable'></td>"
                                End If
                            Next iD

                            'MATRIX extra
                            For iD = 21 To 22
                                ' Slots 21 and 22 use the same test but an inverted, outlined
                                ' label style, which sets the extra-time columns apart.
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, iD) = .PlayerID Then 'PG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, iD) = .PlayerID Then 'SG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, iD) = .PlayerID Then 'SF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, iD) = .PlayerID Then 'PF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, iD) = .PlayerID Then 'C
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic violet label'>C</div></td>"
                                Else
                                    sPos = sPos + "<td class='selectable'></td>"
                                End If
                            Next iD

                            ' The first cell holds the player ID and data-sort holds the depth
                            ' slot, the two values that identify this row.
                            sDepth.Append("<tr align='center'><td>" + CStr(.PlayerID) + "</td><td class='selectable' data-sort=" + CStr(iP) + ">" + sIcons + "</td><td style='text-align:left'><a playerID=" + CStr(.PlayerID) + " class='player-link'>" + sName + "</td>" + sPos + "<td>" + CStr(MP) + "</td></tr>")
                        Else 'Non-coach. Not allow to sort
                            'MATRIX 1st and 2nd half
                            For iD = 1 To 20
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, iD) = .PlayerID Then 'PG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, iD) = .PlayerID Then 'SG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, iD) = .PlayerID Then 'SF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, iD) = .PlayerID Then 'PF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, iD) = .PlayerID Then 'C
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny violet label'>C</div></td>"
                                Else
                                    sPos = sPos + "<td class='selectable'></td>"
                                End If
                            Next iD

                            'MATRIX extra
                            For iD = 21 To 22
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, iD) = .PlayerID Then 'PG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, iD) = .PlayerID Then 'SG
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, iD) = .PlayerID Then 'SF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, iD) = .PlayerID Then 'PF
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, iD) = .PlayerID Then 'C
                                    sPos = sPos + "<td class='selectable'><div class='ui tiny inverted basic violet label'>C</div></td>"
                                Else
                                    sPos = sPos + "<td class='selectable'></td>"
                                End If
                            Next iD

                            ' Same row as the coach version except that the drag cell has no
                            ' 'selectable' class.
                            sDepth.Append("<tr align='center'><td>" + CStr(.PlayerID) + "</td><td data-sort=" + CStr(iP) + ">" + sIcons + "</td><td style='text-align:left'><a playerID=" + CStr(.PlayerID) + " class='player-link'>" + sName + "</td>" + sPos + "<td>" + CStr(MP) + "</td></tr>")
                        End If

                    Else 'Redshirt
                        ' Redshirted names are italic with a shirt icon; an injury adds only the
                        ' icon, without the tooltip that active players get.
                        sName = "<i>" + Trim(Mid(.GetFirstName, 1, 1)) + " " + .GetLastName + "<i class='tshirt red icon'></i>"

                        If .InjuryID > 0 Then
                            sName = sName + " " + "<i class='user injured red icon'></i>"
                        End If

                        sName = sName + "</i>"

                        'MATRIX
                        For iD = 1 To 22 'matrix positions
                            ' All 22 matrix cells are disabled, so matrix entries for a redshirted
                            ' player are not shown here, and the minutes cell reads "---".
                            sPos = sPos + "<td class='disabled'></td>"
                        Next iD

                        sDepth.Append("<tr align='center'><td>" + CStr(.PlayerID) + "</td><td class='disabled' data-sort=" + CStr(iP) + ">" + sIcons + "</td><td class='disabled' style='text-align:left'><a playerID=" + CStr(.PlayerID) + " class='player-link'>" + sName + "</a></td>" + sPos + "<td class='disabled'>---</td></tr>")
                    End If
                End With

            Else

                ' Empty slots show -1 in the pid cell, a disabled move icon and 22 disabled matrix
                ' cells.
                sIcons = "<i class='arrows alternate disabled icon'></i>"

                'MATRIX
                sPos = ""

                For iD = 1 To 22 'matrix positions
                    sPos = sPos + "<td class='disabled'></td>"
                Next iD

                sDepth.Append("<tr align='center'><td>" + "-1" + "</td><td class='disabled' data-sort=" + CStr(iP) + ">" + sIcons + "</td><td class='disabled' style='text-align:left'><i>empty</i></td>" + sPos + "<td class='disabled'>---</td></tr>")
            End If
        Next iP

        ' The status row checks each of the 22 slots and shows a green check only when all five
        ' positions hold a player ID above 0. Any other slot gets a red mark; for example, PG, SG,
        ' SF and PF filled but C at 0 shows red.
        sIcons = "<i class='clock disabled icon'></i>"
        sPos = ""

        For iD = 1 To 22 'matrix positions
            bDisable = True
            For iP = 1 To 5 'player pos
                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(iP, iD) <= 0 Then
                    bDisable = False
                End If
            Next iP
            If bDisable = True Then
                sPos = sPos + "<td><i class='green check circle icon'></i></td>"
            Else
                sPos = sPos + "<td><i class='red exclamation circle icon'></i></td>"
            End If
        Next iD

        ' data-sort 16 places the status row after the 15 depth slots.
        sDepth.Append("<tr align='center'><td>" + "-1" + "</td><td class='disabled' data-sort=16>" + sIcons + "</td><td class='disabled' style='text-align:left'></td>" + sPos + "<td></td></tr>")

        sDepth.Append("</tbody>")

        loadShowDepth = sDepth.ToString

    End Function

    ''' <summary>
    ''' Swaps two players' depth slots and, when asked, their matrix entries too, answering with
    ''' madeswap True or False. The slot numbers iDepth1 and iDepth2 come from the request, not from
    ''' the fields of similar name.
    ''' </summary>
    Function loadSwapDepth(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim nPlayer As Integer
        Dim nPlayer2 As Integer
        Dim iDepth1 As Integer
        Dim iDepth2 As Integer
        Dim bSwapBoth As Boolean
        Dim bCoachSwap As Boolean
        Dim iP, iD As Integer

        Dim jP As New Dictionary(Of String, Object)

        nPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing))
        nPlayer2 = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer2", Nothing))
        iDepth1 = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iDepthSwap1", Nothing))
        iDepth2 = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iDepthSwap2", Nothing))
        bSwapBoth = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "swapboth", Nothing))

        ' The swap is refused when the viewer may not coach or when either player ID is 0.
        If bAllowCoach = False Or nPlayer = 0 Or nPlayer2 = 0 Then 'not allowed
            jP.Add("madeswap", False)
        Else
            bCoachSwap = True

            ' The redshirt check runs only for IDs above 0; a redshirted player on either side
            ' cancels the whole swap and leaves chart and matrix untouched.
            If nPlayer > 0 Then
                If PlayerList.Item(nPlayer).Redshirt = True Then bCoachSwap = False
            End If

            If nPlayer2 > 0 Then
                If PlayerList.Item(nPlayer2).Redshirt = True Then bCoachSwap = False
            End If

            If bCoachSwap = True Then

                'swap player
                TeamList.Item(League.TeamLoaded).SetDepthChart(nPlayer, iDepth2)
                TeamList.Item(League.TeamLoaded).SetDepthChart(nPlayer2, iDepth1)

                'swap depth
                If bSwapBoth = True Then 'swap both first half and second half
                    ' Every one of the 110 matrix cells holding either ID gets the other ID, so
                    ' the two players trade positions in every slot. The ElseIf matters: without
                    ' it, a cell just changed from nPlayer to nPlayer2 would match the second test
                    ' and be changed back.
                    For iP = 1 To 5
                        For iD = 1 To 22
                            If TeamList.Item(League.TeamLoaded).GetSubMatrix(iP, iD) = nPlayer Then
                                TeamList.Item(League.TeamLoaded).SetSubMatrix(nPlayer2, iP, iD)
                            ElseIf TeamList.Item(League.TeamLoaded).GetSubMatrix(iP, iD) = nPlayer2 Then
                                TeamList.Item(League.TeamLoaded).SetSubMatrix(nPlayer, iP, iD)
                            End If
                        Next iD
                    Next iP
                End If

                jP.Add("madeswap", True)
            Else
                jP.Add("madeswap", False)
            End If
        End If

        loadSwapDepth = jP

    End Function

    ''' <summary>
    ''' Places a player at one position of one matrix slot. If the player already played another
    ''' position in that slot, the two trade places with whoever held the target position. Returns
    ''' Nothing.
    ''' </summary>
    Function loadSwapMatrix(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim nPlayer As Integer
        Dim nPlayerOld As Integer
        Dim iPos As Integer
        Dim iX As Integer
        Dim nTransfer As Integer
        Dim iFound As Integer
        Dim iP As Integer

        iPos = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iMatrixPos", Nothing))
        iX = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iMatrixSpace", Nothing))
        nPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing))

        ' Nothing happens for a viewer without coach rights or for a player ID of 0.
        If bAllowCoach = False Or nPlayer = 0 Then
            'do nothing
        Else
            'find position player is playing
            Dim bFound As Boolean = False
            iFound = 0
            ' If the player appears at more than one position in the slot, the last match in PG to
            ' C order is kept.
            For iP = 1 To 5
                If nPlayer = TeamList.Item(League.TeamLoaded).GetSubMatrix(iP, iX) Then
                    bFound = True
                    iFound = iP
                End If
            Next iP

            ' Example: slot 5 has player 101 at SG (2) and player 202 at PG (1). Placing 101 at PG
            ' moves 202 to SG, then puts 101 at PG. When the player was not in the slot, the
            ' occupant of the target position is simply overwritten; when the target is the
            ' player's own position, nothing changes.
            If bFound = True Then 'swap
                nTransfer = TeamList.Item(League.TeamLoaded).GetSubMatrix(iPos, iX)
                TeamList.Item(League.TeamLoaded).SetSubMatrix(nTransfer, iFound, iX)
            End If

            TeamList.Item(League.TeamLoaded).SetSubMatrix(nPlayer, iPos, iX)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Hands the loaded team to a new CRosterSetup through Initialize, with False as the second
    ''' argument. It returns Nothing, so the caller gets no data back.
    ''' </summary>
    Function loadFullAISuggest(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim myAI As CRosterSetup
        myAI = New CRosterSetup

        myAI.Initialize(League.TeamLoaded, False)

        Return Nothing

    End Function

    ''' <summary>
    ''' Same pattern with UpdateSubMatrix on the loaded team, also returning Nothing.
    ''' </summary>
    Function loadAISuggest(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim myAI As CRosterSetup
        myAI = New CRosterSetup

        myAI.UpdateSubMatrix(League.TeamLoaded)

        Return Nothing

    End Function

    ''' <summary>
    ''' Copies all 5 by 22 matrix cells into the locked matrix, replacing any earlier lock.
    ''' loadRestoreMatrix reads them back, so a restore returns the matrix to its state at the last
    ''' lock.
    ''' </summary>
    Function loadLockMatrix(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iP, iX As Integer

        'save current matrix as locked
        For iP = 1 To 5
            For iX = 1 To 22
                TeamList.Item(League.TeamLoaded).SetLockedMatrix(TeamList.Item(League.TeamLoaded).GetSubMatrix(iP, iX), iP, iX)
            Next iX
        Next iP

        Return Nothing

    End Function

    ''' <summary>
    ''' Overwrites every current matrix cell with the locked copy; if no lock was taken, the matrix
    ''' gets whatever the locked matrix holds.
    ''' </summary>
    Function loadRestoreMatrix(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iP, iX As Integer

        'reload matrix original
        For iP = 1 To 5
            For iX = 1 To 22
                TeamList.Item(League.TeamLoaded).SetSubMatrix(TeamList.Item(League.TeamLoaded).GetLockedMatrix(iP, iX), iP, iX)
            Next iX
        Next iP

        Return Nothing

    End Function

    ''' <summary>
    ''' Sets all 110 cells to 0, so every status cell in loadShowDepth turns red and every player's
    ''' minutes read 0.
    ''' </summary>
    Function loadClearMatrix(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iP, iX As Integer

        'clear matrix
        For iP = 1 To 5
            For iX = 1 To 22
                TeamList.Item(League.TeamLoaded).SetSubMatrix(0, iP, iX)
            Next iX
        Next iP

        Return Nothing

    End Function

    ''' <summary>
    ''' Counts how often an ID appears in the 20 regulation slots across all five positions and
    ''' multiplies by 2, since each slot covers two minutes. A player at PG in slots 1 to 10 and at
    ''' SG in slot 15 appears 11 times, giving 22. Slots 21 and 22 are not counted, and IDs of 0 or
    ''' below return 0, so empty cells never add minutes.
    ''' </summary>
    Private Function GetMatrixMinutes(ByVal intID As Integer)

        GetMatrixMinutes = 0

        If intID > 0 Then

            Dim intMins As Integer = 0

            For i = 1 To 20
                For j = 1 To 5
                    If TeamList.Item(League.TeamLoaded).GetSubMatrix(j, i) = intID Then
                        intMins += 1
                    End If
                Next j
            Next i

            GetMatrixMinutes = intMins * 2

        End If

    End Function

    ''' <summary>
    ''' Writes ten minute inputs for the generator. Starters in depth slots 1 to 5 go into
    ''' #startermins and slots 6 to 10, labelled "6th" to "10th", go into #benchmins. Each input
    ''' starts at 0 and has the id txtminutes plus the slot number, the numbering that
    ''' loadGenerateMatrix reads as i1 to i10; empty slots get a disabled input.
    ''' </summary>
    Function loadSetupMatrixGen(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iP As Integer
        Dim sFile As String = ""

        For iP = 1 To 5
            ' Depth slots 1 to 5 are labelled with ConvertPosition of the slot number, so slot 1
            ' shows the name for position 1.
            If TeamList.Item(League.TeamLoaded).GetDepthChart(iP) > 0 Then
                sFile = sFile + "<div class='ui right labeled fluid input'><label class='ui label'><b>" + ConvertPosition(iP) + "</b> " + Trim(Mid(PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(iP)).GetFirstName, 1, 1)) + ". " + PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(iP)).GetLastName + "</label><input type='text' placeholder='Min' value=0 id='txtminutes" + CStr(iP) + "'><div class='ui basic label'>minutes</div></div><br /><br />"
            Else
                sFile = sFile + "<div class='ui right labeled fluid disabled input'><label class='ui label'><b>" + ConvertPosition(iP) + "</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" + CStr(iP) + "'><div class='ui basic label'>minutes</div></div><br /><br />"
            End If
        Next iP

        webui.html("#startermins", sFile, False)
        ' sFile is reset before the bench inputs are built, so the starter markup is not written
        ' into #benchmins as well.
        sFile = ""

        For iP = 6 To 10
            If TeamList.Item(League.TeamLoaded).GetDepthChart(iP) > 0 Then
                sFile = sFile + "<div class='ui right labeled fluid input'><label class='ui label'><b>" + CStr(iP) + "th</b> " + Trim(Mid(PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(iP)).GetFirstName, 1, 1)) + ". " + PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(iP)).GetLastName + "</label><input type='text' placeholder='Min' value=0 id='txtminutes" + CStr(iP) + "'><div class='ui basic label'>minutes</div></div><br /><br />"
            Else
                sFile = sFile + "<div class='ui right labeled fluid disabled input'><label class='ui label'><b>" + CStr(iP) + "th</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" + CStr(iP) + "'><div class='ui basic label'>minutes</div></div><br /><br />"
            End If
        Next iP

        webui.html("#benchmins", sFile, False)

    End Function

    ''' <summary>
    ''' Builds a new regulation matrix from the requested minutes for depth slots 1 to 10, then
    ''' reloads depth.html. Starters fill their own position row using fixed slot patterns. Bench
    ''' players then fill gaps: first at their own position, then at positions their Depth flags
    ''' allow, then by moving a teammate to another open position.
    ''' </summary>
    Function loadGenerateMatrix(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iM(10) As Integer
        ' iM(1) to iM(10) hold the requested minutes for depth slots 1 to 10; index 0 is not used.
        iM(1) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing))
        iM(2) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing))
        iM(3) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i3", Nothing))
        iM(4) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i4", Nothing))
        iM(5) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i5", Nothing))
        iM(6) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i6", Nothing))
        iM(7) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i7", Nothing))
        iM(8) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i8", Nothing))
        iM(9) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i9", Nothing))
        iM(10) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i10", Nothing))

        Dim i, j, iP, iX, iMin, iFreq As Integer
        Dim bFound As Boolean

        With TeamList.Item(League.TeamLoaded)
            'MINUTES
            For i = 1 To 10
                ' Minutes are clamped to 0 to 40 and rounded down to an even number, one slot per
                ' two minutes. For example, 37 gives Int(18.5) * 2 = 36, 55 gives 40 and -3 gives
                ' 0. The strings "0" and "40" are converted to Integer on assignment.
                If iM(i) <= 0 Then
                    iM(i) = "0"
                Else
                    If iM(i) > 40 Then
                        iM(i) = "40"
                    End If

                    iM(i) = CInt(Int(iM(i) / 2) * 2)
                End If
            Next i

            'wipe matrix
            For i = 1 To 5
                ' Only slots 1 to 20 are wiped, so the extra-time slots 21 and 22 keep their
                ' earlier contents.
                For j = 1 To 20
                    .SetSubMatrix(0, i, j)
                Next j
            Next i

            'put in starters first
            For i = 1 To 5
                ' Starter i goes into matrix row i, whatever the player's own Position. So depth
                ' slot 1 fills the PG row, slot 2 the SG row, and so on.
                iMin = iM(i)
                iP = .GetDepthChart(i)

                ' A zero request or an empty depth slot leaves that position row empty for the
                ' bench step.
                If iMin = 0 Or iP = 0 Then
                    'do nothing
                Else
                    ' Each tier fills every slot of the row except a fixed set, so the slots
                    ' filled times two equal the tier value: 40 fills all 20, 38 leaves out one,
                    ' 36 leaves out two. A request between tiers lands on the lower one: 22 fills
                    ' 10 slots for 20 minutes, and 2 is below the lowest tier and fills none.
                    If iMin = 40 Then 'all pos
                        For j = 1 To 20
                            If .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j

                    ElseIf iMin >= 38 Then '5 mins OT
                        ' RandomRange(1, 3) picks which of three patterns leaves out the single
                        ' slot; the results 1, 2 and 3 each have a branch.
                        iFreq = RandomRange(1, 3)
                        If iFreq = 1 Then '15-16
                            For j = 1 To 20
                                If j <> 16 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 2 Then '16-17
                            For j = 1 To 20
                                If j <> 17 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 3 Then '17-18
                            For j = 1 To 20
                                If j <> 18 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        End If

                    ElseIf iMin >= 36 Then '4 mins OT
                        ' Here two slots are left out, one in each half, leaving 18 slots or 36
                        ' minutes.
                        iFreq = RandomRange(1, 3)
                        If iFreq = 1 Then '14-16
                            For j = 1 To 20
                                If j <> 7 And j <> 16 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 2 Then '13-15
                            For j = 1 To 20
                                If j <> 6 And j <> 15 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 3 Then '15-17
                            For j = 1 To 20
                                If j <> 8 And j <> 17 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        End If

                    ElseIf iMin >= 34 Then '3 mins OT
                        ' Three slots are left out, leaving 17 slots or 34 minutes.
                        iFreq = RandomRange(1, 3)
                        If iFreq = 1 Then '13-14-16
                            For j = 1 To 20
                                If j <> 5 And j <> 6 And j <> 16 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 2 Then '13-15-16
                            For j = 1 To 20
                                If j <> 5 And j <> 15 And j <> 16 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        ElseIf iFreq = 3 Then '13-15-17
                            For j = 1 To 20
                                If j <> 5 And j <> 10 And j <> 15 And .GetSubMatrix(i, j) = 0 Then
                                    .SetSubMatrix(iP, i, j)
                                End If
                            Next j
                        End If

                    ElseIf iMin >= 32 Then '2 mins OT
                        ' From 32 minutes down the patterns are fixed: 32 leaves out four slots,
                        ' 30 five, 28 six, 26 seven and 24 eight. Each count matches (20 minus
                        ' slots left out) times 2.
                        For j = 1 To 20
                            If j <> 5 And j <> 10 And j <> 16 And j <> 17 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 30 Then
                        For j = 1 To 20
                            If j <> 4 And j <> 5 And j <> 10 And j <> 14 And j <> 18 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 28 Then
                        For j = 1 To 20
                            If j <> 6 And j <> 7 And j <> 8 And j <> 16 And j <> 17 And j <> 18 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 26 Then
                        For j = 1 To 20
                            If j <> 5 And j <> 6 And j <> 9 And j <> 10 And j <> 14 And j <> 17 And j <> 18 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 24 Then
                        For j = 1 To 20
                            If j <> 3 And j <> 4 And j <> 5 And j <> 9 And j <> 13 And j <> 14 And j <> 15 And j <> 16 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 20 Then
                        ' 20 minutes leaves out ten slots, five per half, for 10 slots.
                        For j = 1 To 20
                            If j <> 4 And j <> 5 And j <> 6 And j <> 9 And j <> 10 And j <> 13 And j <> 14 And j <> 15 And j <> 18 And j <> 19 And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 16 Then
                        ' Below 20 the tiers list the slots to fill instead: 16 uses eight slots,
                        ' 12 six, 8 four and 4 two. Each set is split evenly between the halves
                        ' and always includes slots 1 and 11, the first slot of each half.
                        For j = 1 To 20
                            If (j = 1 Or j = 2 Or j = 7 Or j = 8 Or j = 11 Or j = 12 Or j = 17 Or j = 18) And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 12 Then
                        For j = 1 To 20
                            If (j = 1 Or j = 2 Or j = 3 Or j = 11 Or j = 12 Or j = 13) And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 8 Then
                        For j = 1 To 20
                            If (j = 1 Or j = 2 Or j = 11 Or j = 12) And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    ElseIf iMin >= 4 Then
                        For j = 1 To 20
                            If (j = 1 Or j = 11) And .GetSubMatrix(i, j) = 0 Then
                                .SetSubMatrix(iP, i, j)
                            End If
                        Next j
                    End If
                End If
            Next i

            ' Bench players are handled in depth order 6 to 10, so the sixth player gets first
            ' claim on the cells the starters left empty. The matrix row is taken from the
            ' player's PlayerList Position, which therefore must be 1 to 5.
            For i = 6 To 10
                If .GetDepthChart(i) > 0 Then

                    ' iMin counts the remaining minutes and drops by 2 per cell filled. Because
                    ' requests are even it reaches exactly 0, which stops every later fill loop;
                    ' for example, 10 minutes allow five cells.
                    iMin = iM(i)

                    'put preferred position
                    For j = 1 To 20
                        ' First pass: fill empty cells in the player's own Position row, from slot
                        ' 1 upward. No on-court check is needed yet, since this player has not
                        ' been placed anywhere.
                        If .GetSubMatrix(PlayerList.Item(.GetDepthChart(i)).Position, j) = 0 And iMin > 0 Then
                            .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, PlayerList.Item(.GetDepthChart(i)).Position, j)
                            iMin -= 2
                        End If
                    Next j

                    'add other positions
                    'PG
                    If PlayerList.Item(.GetDepthChart(i)).DepthPG = True Then
                        ' Each Depth flag allows filling empty cells of that position row, but
                        ' only in slots where the player is not already on court at another
                        ' position. bFound stays True only when none of the five cells holds the
                        ' player's ID. The flags are tried in the order PG, SG, SF, PF, C.
                        For j = 1 To 20
                            If .GetSubMatrix(1, j) = 0 And iMin > 0 Then
                                bFound = True
                                For iP = 1 To 5
                                    If .GetSubMatrix(iP, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iP
                                If bFound = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, 1, j)
                                    iMin -= 2
                                End If
                            End If
                        Next j
                    End If

                    'SG
                    If PlayerList.Item(.GetDepthChart(i)).DepthSG = True Then
                        For j = 1 To 20
                            If .GetSubMatrix(2, j) = 0 And iMin > 0 Then
                                bFound = True
                                For iP = 1 To 5
                                    If .GetSubMatrix(iP, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iP
                                If bFound = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, 2, j)
                                    iMin -= 2
                                End If
                            End If
                        Next j
                    End If

                    'SF
                    If PlayerList.Item(.GetDepthChart(i)).DepthSF = True Then
                        For j = 1 To 20
                            If .GetSubMatrix(3, j) = 0 And iMin > 0 Then
                                bFound = True
                                For iP = 1 To 5
                                    If .GetSubMatrix(iP, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iP
                                If bFound = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, 3, j)
                                    iMin -= 2
                                End If
                            End If
                        Next j
                    End If

                    'PF
                    If PlayerList.Item(.GetDepthChart(i)).DepthPF = True Then
                        For j = 1 To 20
                            If .GetSubMatrix(4, j) = 0 And iMin > 0 Then
                                bFound = True
                                For iP = 1 To 5
                                    If .GetSubMatrix(iP, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iP
                                If bFound = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, 4, j)
                                    iMin -= 2
                                End If
                            End If
                        Next j
                    End If

                    'C
                    If PlayerList.Item(.GetDepthChart(i)).DepthC = True Then
                        For j = 1 To 20
                            If .GetSubMatrix(5, j) = 0 And iMin > 0 Then
                                bFound = True
                                For iP = 1 To 5
                                    If .GetSubMatrix(iP, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iP
                                If bFound = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, 5, j)
                                    iMin -= 2
                                End If
                            End If
                        Next j
                    End If

                    'teammates leaving
                    If iMin > 0 Then
                        ' Last pass for minutes still left, over each slot where the player is off
                        ' court. The teammate at the player's Position moves to the first open
                        ' position, in PG to C order, that the teammate's Depth flags allow and
                        ' that is not the teammate's current row; the player then takes the freed
                        ' cell. Example: a bench SF finds the SF cell of slot 9 held by a teammate
                        ' with DepthPF True and the PF cell empty, so the teammate moves to PF and
                        ' the bench player takes SF.
                        iP = PlayerList.Item(.GetDepthChart(i)).Position
                        For j = 1 To 20
                            If iMin > 0 Then
                                bFound = True
                                For iX = 1 To 5
                                    If .GetSubMatrix(iX, j) = PlayerList.Item(.GetDepthChart(i)).PlayerID Then
                                        bFound = False
                                    End If
                                Next iX
                                If bFound = True Then
                                    If PlayerList.Item(.GetSubMatrix(iP, j)).DepthPG = True And iP <> 1 And .GetSubMatrix(1, j) = 0 Then
                                        'move player to sub in pg
                                        .SetSubMatrix(.GetSubMatrix(iP, j), 1, j)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, iP, j)
                                        iMin -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(iP, j)).DepthSG = True And iP <> 2 And .GetSubMatrix(2, j) = 0 Then
                                        'move player to sub in sg
                                        .SetSubMatrix(.GetSubMatrix(iP, j), 2, j)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, iP, j)
                                        iMin -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(iP, j)).DepthSF = True And iP <> 3 And .GetSubMatrix(3, j) = 0 Then
                                        'move player to sub in sf
                                        .SetSubMatrix(.GetSubMatrix(iP, j), 3, j)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, iP, j)
                                        iMin -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(iP, j)).DepthPF = True And iP <> 4 And .GetSubMatrix(4, j) = 0 Then
                                        'move player to sub in from pf
                                        .SetSubMatrix(.GetSubMatrix(iP, j), 4, j)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, iP, j)
                                        iMin -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(iP, j)).DepthC = True And iP <> 5 And .GetSubMatrix(5, j) = 0 Then
                                        'move player to sub in c
                                        .SetSubMatrix(.GetSubMatrix(iP, j), 5, j)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(i)).PlayerID, iP, j)
                                        iMin -= 2
                                    End If
                                End If
                            End If
                        Next j
                    End If
                End If
            Next i

        End With

        ' The page is loaded afresh after generation instead of receiving data; the method returns
        ' Nothing.
        webui.GoToPage("depth.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills #playerbio and #playerstat for the chosen player and returns the five Depth flags and
    ''' SubOut under the keys depthpg to depthc and subout. Without coach rights, or for ID 0,
    ''' nothing is drawn and an empty dictionary is returned.
    ''' </summary>
    Function loadPlayerEdit(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iPlayer As Integer
        Dim jP As New Dictionary(Of String, Object)
        Dim sStats As New System.Text.StringBuilder

        iPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing))

        If bAllowCoach = False Or iPlayer = 0 Then
            'work done
        Else

            With PlayerList.Item(iPlayer)

                Dim sMPG, sPPG, sAPG, sRPG, sSPG, sBPG, sPhoto As String
                Dim sStarcode As String = GetRatingStarCode(GetRating(.PlayerID))

                ' CurrentStatsList values are shown to one decimal, so 12.345 reads "12.3".
                sMPG = Format(CurrentStatsList.Item(iPlayer).MPG, "0.0")
                sPPG = Format(CurrentStatsList.Item(iPlayer).PPG, "0.0")
                sAPG = Format(CurrentStatsList.Item(iPlayer).APG, "0.0")
                sRPG = Format(CurrentStatsList.Item(iPlayer).RPG, "0.0")
                sSPG = Format(CurrentStatsList.Item(iPlayer).SPG, "0.0")
                sBPG = Format(CurrentStatsList.Item(iPlayer).BPG, "0.0")

                ' A photo path that begins with "fac/", or the photo default.png, gets a jersey
                ' image from the team logo path layered over it. Any other photo gets an empty
                ' jersey src.
                If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                    sPhoto = "disk://graphics/players/jerseys/" + TeamList.Item(League.TeamLoaded).GetLogoPath
                Else
                    sPhoto = ""
                End If

                ' A faint team logo at a fixed screen position sits behind the bio.
                Dim sFile As String = "<img style='position:fixed; left:450px; top:977px; width:90px; height:90px; opacity:0.1' src='disk://graphics/logos/" + TeamList.Item(League.TeamLoaded).GetLogoPath + "'>"
                sFile = sFile + "<div class='ui two column grid'>"
                sFile = sFile + "<div class='ui column' style='width:30%; margin-top:-12px; margin-left:-35px'>"
                sFile = sFile + "<div class='image'>"
                sFile = sFile + "<div class='parent'>"
                sFile = sFile + "<div class='imgPhoto'>"
                sFile = sFile + "<image src='disk://graphics/players/" + .GetPhoto + "' style='max-width:122px; max-height:92px';>"
                sFile = sFile + "</div>"
                sFile = sFile + "<div class='imgJersey'>"
                sFile = sFile + "<image src='" + sPhoto + "' style='max-width:122px; max-height:92px'>"
                sFile = sFile + "</div>"
                sFile = sFile + "</div>"
                sFile = sFile + "</div>"
                sFile = sFile + "</div>"
                sFile = sFile + "<div class='ui column' style='width:70%'>"
                sFile = sFile + "<h2>" + "#" + CStr(.JerseyNum) + " " + Trim(Mid(.GetFirstName, 1, 1)) + ". " + .GetLastName + "</h2>"
                sFile = sFile + "<div Class='ui divider'></div>"
                sFile = sFile + "<h3 style='margin-left:30px; margin-top:-10px'>" + ConvertPosition(.Position) + " | " + .GetDisplayHeight + " | " + CStr(.Weight) + "lbs." + "</h3>"
                sFile = sFile + "</div>"
                sFile = sFile + "</div>"

                webui.html("#playerbio", sFile, False)

                'Player Statistics
                sStats.Append("<div class='ui mini statistics'>")
                ' Seven statistic blocks follow in one row: six CurrentStatsList values and the
                ' star rating from GetRatingStarCode.
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sMPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("MPG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sPPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("PPG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sAPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("APG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sRPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("RPG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sSPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("SPG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value' style='color:white'>")
                sStats.Append(sBPG + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("BPG")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("<div class='statistic' style='margin-top:-10px'>")
                sStats.Append("<div class='value'>")
                sStats.Append(sStarcode + "")
                sStats.Append("</div>")
                sStats.Append("<div class='label' style='color:#cccccc'>")
                sStats.Append("Overall Rating")
                sStats.Append("</div>")
                sStats.Append("</div>")
                sStats.Append("</div>")

                webui.html("#playerstat", sStats.ToString, False)

                jP.Add("depthpg", .DepthPG)
                jP.Add("depthsg", .DepthSG)
                jP.Add("depthsf", .DepthSF)
                jP.Add("depthpf", .DepthPF)
                jP.Add("depthc", .DepthC)
                ' Viewing a player raises a stored SubOut below 50 to 50 on the player record
                ' itself, not only in the reply, so the value sent is never below 50.
                If .SubOut < 50 Then .SubOut = 50
                jP.Add("subout", .SubOut)

            End With
        End If

        loadPlayerEdit = jP

    End Function

    ''' <summary>
    ''' Empties both panels that loadPlayerEdit fills.
    ''' </summary>
    Function loadClearPlayerEdit(ByVal webui As WebUI, ByVal jsonObj As Object)

        webui.html("#playerbio", "", False)
        webui.html("#playerstat", "", False)

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the five flags d1 to d5 as DepthPG, DepthSG, DepthSF, DepthPF and DepthC, the flags
    ''' loadGenerateMatrix uses when it places bench players. The request is ignored without coach
    ''' rights or for ID 0.
    ''' </summary>
    Function loadUpdatePlayerPos(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iPlayer As Integer
        Dim bDepth1, bDepth2, bDepth3, bDepth4, bDepth5 As Boolean

        iPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing))
        bDepth1 = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "d1", Nothing))
        bDepth2 = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "d2", Nothing))
        bDepth3 = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "d3", Nothing))
        bDepth4 = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "d4", Nothing))
        bDepth5 = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "d5", Nothing))

        If bAllowCoach = False Or iPlayer = 0 Then
            'work done
        Else
            With PlayerList.Item(iPlayer)
                .DepthPG = bDepth1
                .DepthSG = bDepth2
                .DepthSF = bDepth3
                .DepthPF = bDepth4
                .DepthC = bDepth5
            End With
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores iSub unchanged as the player's SubOut. A value below 50 is raised to 50 the next time
    ''' loadPlayerEdit shows the player.
    ''' </summary>
    Function loadUpdatePlayerSubOut(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iPlayer As Integer
        Dim iSub As Integer
        iPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing))
        iSub = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iSub", Nothing))

        If bAllowCoach = False Or iPlayer = 0 Then
            'work done
        Else
            PlayerList.Item(iPlayer).SubOut = iSub
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Renders one row per recorded lineup of the loaded team. Each row shows minutes, points
    ''' scored and allowed, plus-minus, plus-minus per 40 minutes, two ratings and their difference,
    ''' and shooting ratios for the lineup and its opponents.
    ''' </summary>
    Function loadShowLineups(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sL As New System.Text.StringBuilder
        Dim iL As Integer

        With TeamStatsList.Item(League.TeamLoaded)

            '------------------------------------------------------------------------------
            'HEADERS
            '------------------------------------------------------------------------------
            sL.Append("<thead><tr><th>Lineup</th><th>Minutes</th><th>Scored</th><th>Allowed</th><th>+/-</th><th>PER 40</th><th>ORtg</th><th>DRtg</th><th>NetRtg</th><th>FG%</th><th>3P%</th><th>FT%</th><th>Opp FG%</th><th>Opp 3P%</th><th>Opp FT%</th></tr></thead>")
            sL.Append("<tbody>")

            '------------------------------------------------------------------------------
            'STATS
            '------------------------------------------------------------------------------
            Dim i As Integer
            Dim s As String
            Dim iLinMin, iLinPM, iLinPM40 As Double
            Dim iSetMP As Integer
            Dim sLinFG, sLin3P, sLinFT, sLino3P, sLinoFT, sLinoFG As String
            Dim fLinoFG, fLino3P As Double

            ' Up to 500 lineups are read. The first lineup with no player in position 1 ends the
            ' list, because setting iL to 500 makes Next step past the limit.
            For iL = 1 To 500
                If .GetLineupCombo(1, iL) > 0 Then

                    ' Only lineups with stats 1 and 2 above 0 get computed values; the rest show
                    ' zeros, so neither of those two stats is ever used as a divisor while at 0.
                    If .GetLineupStat(1, iL) > 0 And .GetLineupStat(2, iL) > 0 Then
                        ' Stat 2 is divided by 60 for the Minutes column, so 1500 shows as 25.0.
                        iLinMin = .GetLineupStat(2, iL) / 60
                        iLinPM = .GetLineupStat(3, iL) - .GetLineupStat(4, iL)
                        iSetMP = .GetLineupStat(1, iL)
                        ' iSetMP cancels out, leaving 40 times plus-minus over minutes. A lineup
                        ' at +10 in 20 minutes shows 20.0 whatever stat 1 holds.
                        iLinPM40 = 40 / (iLinMin / iSetMP) * (iLinPM / iSetMP)

                        If .GetLineupStat(7, iL) > 0 Then
                            ' Each ratio is taken only when its divisor stat is above 0. The
                            ' ".000" format drops the leading zero, so 0.456 shows as ".456".
                            sLinFG = Format(.GetLineupStat(8, iL) / .GetLineupStat(7, iL), ".000")
                        Else
                            sLinFG = ".000"
                        End If
                        If .GetLineupStat(9, iL) > 0 Then
                            sLinFT = Format(.GetLineupStat(10, iL) / .GetLineupStat(9, iL), ".000")
                        Else
                            sLinFT = ".000"
                        End If
                        If .GetLineupStat(11, iL) > 0 Then
                            sLin3P = Format(.GetLineupStat(12, iL) / .GetLineupStat(11, iL), ".000")
                        Else
                            sLin3P = ".000"
                        End If

                        '---------------------------------------------------------------------------------------------------------------
                        'OPP PCT
                        '---------------------------------------------------------------------------------------------------------------
                        'FG%
                        If .GetLineupStat(15, iL) > 0 Then
                            sLinoFG = Format(.GetLineupStat(16, iL) / .GetLineupStat(15, iL), ".000")
                        Else
                            sLinoFG = ".000"
                        End If
                        'FT%
                        If .GetLineupStat(17, iL) > 0 Then
                            sLinoFT = Format(.GetLineupStat(18, iL) / .GetLineupStat(17, iL), ".000")
                        Else
                            sLinoFT = ".000"
                        End If
                        '3P%
                        If .GetLineupStat(19, iL) > 0 Then
                            sLino3P = Format(.GetLineupStat(20, iL) / .GetLineupStat(19, iL), ".000")
                        Else
                            sLino3P = ".000"
                        End If
                        '=============================================================================================================

                        fLinoFG = (.GetLineupStat(3, iL) / (.GetLineupStat(7, iL) - .GetLineupStat(5, iL) + .GetLineupStat(6, iL) + (0.4 * .GetLineupStat(9, iL))))
                        ' Fills the ORtg column: stat 3 divided by (stat 7 - stat 5 + stat 6 + 0.4
                        ' * stat 9), times 100. With stat 3 at 50, stat 7 at 40, stat 5 at 5, stat
                        ' 6 at 8 and stat 9 at 10, the divisor is 47 and the value is 106.4.
                        fLinoFG *= 100

                        ' DRtg uses the same form over the opposing stats: stat 4 over (stat 15 -
                        ' stat 13 + stat 14 + 0.4 * stat 17), times 100. NetRtg in the row is the
                        ' first rating minus this one.
                        fLino3P = (.GetLineupStat(4, iL) / (.GetLineupStat(15, iL) - .GetLineupStat(13, iL) + .GetLineupStat(14, iL) + (0.4 * .GetLineupStat(17, iL))))
                        fLino3P *= 100
                    Else
                        iLinMin = 0
                        iLinPM = 0
                        iSetMP = 0
                        iLinPM40 = 0
                        sLinFG = ".000"
                        sLin3P = ".000"
                        sLinFT = ".000"
                        sLinoFG = ".000"
                        sLino3P = ".000"
                        sLinoFT = ".000"
                        fLinoFG = 0
                        fLino3P = 0
                    End If

                    ' The lineup label lists all five players as "Last, First", separated by " |
                    ' ".
                    s = ""
                    For i = 1 To 5
                        s = s + PlayerList.Item(.GetLineupCombo(i, iL)).GetLastName + ", " + PlayerList.Item(.GetLineupCombo(i, iL)).GetFirstName
                        If i < 5 Then s = s + "  |  "
                    Next i

                    ' Columns follow the header order. FG% is stat 8 over 7, 3P% is 12 over 11 and
                    ' FT% is 10 over 9, and the opponent columns use 16 over 15, 20 over 19 and 18
                    ' over 17.
                    sL.Append("<tr><td>" + s + "</td><td>" + Format(iLinMin, "0.0") + "</td><td>" + CStr(.GetLineupStat(3, iL)) + "</td><td>" + CStr(.GetLineupStat(4, iL)) + "</td><td>" + CStr(iLinPM) + "</td><td>" + Format(iLinPM40, "0.0") + "</td><td>" + Format(fLinoFG, "0.0") + "</td><td>" + Format(fLino3P, "0.0") + "</td><td>" + Format((fLinoFG - fLino3P), "0.0") + "</td><td>" + sLinFG + "</td><td>" + sLin3P + "</td><td>" + sLinFT + "</td><td>" + sLinoFG + "</td><td>" + sLino3P + "</td><td>" + sLinoFT + "</td></tr>")
                Else
                    iL = 500
                End If
            Next iL
        End With
        sL.Append("</tbody>")

        Return sL.ToString

    End Function

    ''' <summary>
    ''' Renders the four-factor view of the same lineup records, offensive and defensive, leaving
    ''' out lineups with under 20 minutes.
    ''' </summary>
    Function loadShowLineups4F(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sL As New System.Text.StringBuilder
        Dim iL As Integer

        With TeamStatsList.Item(League.TeamLoaded)

            '------------------------------------------------------------------------------
            'HEADERS
            '------------------------------------------------------------------------------
            sL.Append("<thead><tr><th>Lineup</th><th>Minutes</th><th>+/-</th><th>OFF eFG%</th><th>OFF TOV%</th><th>OFF ORB%</th><th>OFF FT Rate</th><th>DEF eFG%</th><th>DEF TOV%</th><th>DEF ORB%</th><th>DEF FT Rate</th></tr></thead>")
            sL.Append("<tbody>")

            '------------------------------------------------------------------------------
            'STATS
            '------------------------------------------------------------------------------
            Dim i As Integer
            Dim s As String
            Dim iLinMin, iLinPM As Double
            Dim iSetMP As Integer
            Dim sLinoFG, sLinoTOV, sLinoORB, sLinoFTR As String
            Dim sLinFG, sLinTOV, sLinDRB, sLinFTR As String

            For iL = 1 To 500
                If .GetLineupCombo(1, iL) > 0 Then

                    If .GetLineupStat(1, iL) > 0 And .GetLineupStat(2, iL) > 0 Then
                        iLinMin = .GetLineupStat(2, iL) / 60
                        iLinPM = .GetLineupStat(3, iL) - .GetLineupStat(4, iL)
                        iSetMP = .GetLineupStat(1, iL)

                        ' Offensive eFG% is (stat 8 + 0.5 * stat 12) / stat 7. Values of 20, 6 and
                        ' 40 give 23 / 40, shown as ".575".
                        sLinoFG = Format((.GetLineupStat(8, iL) + (0.5 * .GetLineupStat(12, iL))) / .GetLineupStat(7, iL), ".000")
                        ' TOV% divides stat 6 by (stat 7 + 0.44 * stat 9 + stat 6). With 8, 40 and
                        ' 10 that is 8 / 52.4, shown as ".153".
                        sLinoTOV = Format(.GetLineupStat(6, iL) / (.GetLineupStat(7, iL) + (0.44 * .GetLineupStat(9, iL)) + .GetLineupStat(6, iL)), ".000")
                        ' ORB% is stat 5 over stat 5 plus stat 22; the DEF ORB% column below uses
                        ' stat 13 over stat 13 plus stat 21.
                        sLinoORB = Format((.GetLineupStat(5, iL) / (.GetLineupStat(5, iL) + .GetLineupStat(22, iL))), ".000")
                        ' FT Rate is stat 10 over stat 7, scaled by 100 and shown to one decimal,
                        ' so 12 over 40 gives "30.0".
                        sLinoFTR = Format((.GetLineupStat(10, iL) / .GetLineupStat(7, iL)) * 100.0, "0.0")
                        ' The defensive columns repeat the offensive formulas with the opposing
                        ' stats 15 to 20 in place of 7 to 12, and stat 14 in place of stat 6.
                        sLinFG = Format((.GetLineupStat(16, iL) + (0.5 * .GetLineupStat(20, iL))) / .GetLineupStat(15, iL), ".000")
                        sLinTOV = Format(.GetLineupStat(14, iL) / (.GetLineupStat(15, iL) + (0.44 * .GetLineupStat(17, iL)) + .GetLineupStat(14, iL)), ".000")
                        sLinDRB = Format((.GetLineupStat(13, iL) / (.GetLineupStat(13, iL) + .GetLineupStat(21, iL))), ".000")
                        sLinFTR = Format((.GetLineupStat(18, iL) / .GetLineupStat(15, iL)) * 100.0, "0.0")

                    Else
                        iLinMin = 0
                        iLinPM = 0
                        iSetMP = 0

                        sLinoFG = ".000"
                        sLinoTOV = ".000"
                        sLinoORB = ".000"
                        sLinoFTR = "0.0"
                        sLinFG = ".000"
                        sLinTOV = ".000"
                        sLinDRB = ".000"
                        sLinFTR = "0.0"
                    End If

                    s = ""
                    For i = 1 To 5
                        s = s + PlayerList.Item(.GetLineupCombo(i, iL)).GetLastName + ", " + PlayerList.Item(.GetLineupCombo(i, iL)).GetFirstName
                        If i < 5 Then s = s + "  |  "
                    Next i

                    ' The 20-minute cut applies after all values are computed, so short lineups
                    ' still go through the formulas but get no row. Lineups with stat 1 or 2 at 0
                    ' have 0 minutes and are skipped as well.
                    If iLinMin >= 20.0 Then
                        sL.Append("<tr><td>" + s + "</td><td>" + Format(iLinMin, "0.0") + "</td><td>" + CStr(iLinPM) + "</td><td>" + sLinoFG + "</td><td>" + sLinoTOV + "</td><td>" + sLinoORB + "</td><td>" + sLinoFTR + "</td><td>" + sLinFG + "</td><td>" + sLinTOV + "</td><td>" + sLinDRB + "</td><td>" + sLinFTR + "</td></tr>")
                    End If
                Else
                    ' Same early stop as in loadShowLineups: the first lineup with no player in
                    ' position 1 ends the loop.
                    iL = 500
                End If
            Next iL
        End With
        sL.Append("</tbody>")

        Return sL.ToString

    End Function

End Class
