' Drives a team strategy page for the loaded team. It reads and writes the team's ten offensive
' and ten defensive set choices, its offensive focus and its normal/transition split, and builds
' HTML for the page. The page first calls returnItems to get the current values as a dictionary,
' which also caches the team color in sColor. The click handlers later reuse that cached color, so
' returnItems should run before them. Each update handler reads named values from the script's
' data object and writes them straight into the team record, while roster tables and set
' descriptions are built as HTML strings and either returned or pushed into page elements.
Imports ElectricUI
Imports System.Text

''' <summary>
''' Page handler whose fields carry state between the page's calls to its public functions; the
''' background interface is satisfied by GetBackgroundURL below.
''' </summary>
Public Class strategy
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Team primary color as an HTML color string, filled lazily by returnItems and reused by
    ''' loadOffClick and loadDefClick; unset, empty or a single space all count as not yet computed.
    ''' </summary>
    Dim sColor As String
    ''' <summary>
    ''' Whether the loaded user may act as the team's coach; recomputed in OnLoadEnd and in
    ''' returnItems, and exposed to the page only under the key allowcoach.
    ''' </summary>
    Dim bAllowCoach As Boolean

    ''' <summary>
    ''' Roster player IDs by roster slot, used from index 1 to 15 with index 0 unused; a 0 entry
    ''' marks an empty slot that gets no table row.
    ''' </summary>
    Dim intPIDs(15) As Integer
    ''' <summary>
    ''' Position per roster slot, reset to 100 before each refill so slots without a player hold
    ''' that value.
    ''' </summary>
    Dim intPos(15) As Integer
    ''' <summary>
    ''' Roster size taken from the team's NumPlayers when a table is built; it bounds the row loop,
    ''' so it must not exceed 15.
    ''' </summary>
    Dim iTotalPlayers As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        ' The previous form name is saved before sActiveForm is overwritten; swapping these two
        ' lines would make sLastForm equal "Strategy".
        sLastForm = sActiveForm
        sActiveForm = "Strategy"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)


    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim leagueName As String = League.GetLeagueName
        Dim today As String

        ' When the league logo file exists, the center region shows it at 27 pixels high in front
        ' of the league name; otherwise only the name is shown.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & leagueName)
        Else
            webui.setCenterWindowRegion(leagueName)
        End If

        today = GetToday()
        webui.setRightWindowRegion(today)

        ' With no user loaded (0), coach actions are allowed and the method returns early,
        ' skipping the team lookup below.
        If UserLoaded = 0 Then
            bAllowCoach = True
            Return
        End If
        ' Only the team's first coach slot is compared with the loaded user; a match grants coach
        ' rights.
        If TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
            bAllowCoach = True
        Else
            bAllowCoach = False
        End If


    End Sub
    Public Overrides Sub CloseDown(ByVal webui As WebUI)
        'Called when the window is closed
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub


    ''' <summary>
    ''' Fixed background for this page, served from the app's own resource scheme.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the page's starting data as a dictionary keyed by name: allowcoach, off1 to off10,
    ''' def1 to def10, offfocus, offsetuse and color. The script reads these by key, so renaming a
    ''' key here breaks the matching field on the page.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim oData As New Dictionary(Of String, Object)
        Dim i As Integer

        ' In VB, comparing a String to Nothing is the same as comparing it to an empty string, so
        ' this test treats unset, empty and single-space values alike and computes the color once
        ' per handler instance.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                ' PrimeColor is held as an OLE color integer; FromOle turns it into a Color and
                ' ToHtml into an HTML color string.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' Same rule as in OnLoadEnd, repeated so the flag reflects the current user and team each
        ' time the page asks for its data.
        If UserLoaded = 0 Then
            bAllowCoach = True
        ElseIf TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
            bAllowCoach = True
        Else
            bAllowCoach = False
        End If
        oData.Add("allowcoach", bAllowCoach)

        ' Offensive/Defensive Strategies
        For i = 1 To 10
            ' Keys off1..off10 and def1..def10 match the slot numbers that the update handlers
            ' write.
            oData.Add("off" & CStr(i), TeamList.Item(League.TeamLoaded).GetOffenseSets(i))
            oData.Add("def" & CStr(i), TeamList.Item(League.TeamLoaded).GetDefenseSets(i))
        Next
        oData.Add("offfocus", TeamList.Item(League.TeamLoaded).OffFocus)
        ' offsetuse carries NormalOff only; TransOff is not sent because loadUpdateSetUse derives
        ' it as 100 minus NormalOff.
        oData.Add("offsetuse", TeamList.Item(League.TeamLoaded).NormalOff)

        'Team Color
        oData.Add("color", sColor)

        Return oData

    End Function

    ''' <summary>
    ''' Stores the chosen offensive focus; if the lookup yields Nothing, CInt turns it into 0, and a
    ''' non-numeric string makes CInt throw before anything is written.
    ''' </summary>
    Public Function loadUpdateFocus(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iFocus As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "offfocus", Nothing))

        TeamList.Item(League.TeamLoaded).OffFocus = iFocus
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the normal-offense share and derives the transition share so the two add to 100, e.g.
    ''' offsetuse 70 gives NormalOff 70 and TransOff 30. No range check is made, so 120 would give
    ''' TransOff -20.
    ''' </summary>
    Public Function loadUpdateSetUse(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iUse As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "offsetuse", Nothing))

        TeamList.Item(League.TeamLoaded).NormalOff = iUse
        TeamList.Item(League.TeamLoaded).TransOff = 100 - iUse

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads off1 to off7 and writes them into offense slots 1 to 7; slots 8 to 10 keep their
    ''' values. Every value is read before any is written, so a conversion failure in the first loop
    ''' leaves the team unchanged.
    ''' </summary>
    Public Function loadUpdateOffense(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' Sized 0 to 7 so slot numbers index it directly; index 0 stays unused.
        Dim iSetNums(7) As Integer
        Dim iCount As Integer
        For iCount = 1 To 7
            iSetNums(iCount) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "off" & CStr(iCount), Nothing))
        Next
        For iCount = 1 To 7
            ' SetOffenseSets takes the set number first and the slot number second.
            TeamList.Item(League.TeamLoaded).SetOffenseSets(iSetNums(iCount), iCount)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Handles defensive slots 1 to 5 from keys def1 to def5, with the same read-all-then-write
    ''' order as loadUpdateOffense.
    ''' </summary>
    Public Function loadUpdateDefense1(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iSetNums(5) As Integer
        Dim iCount As Integer
        For iCount = 1 To 5
            iSetNums(iCount) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "def" & CStr(iCount), Nothing))
        Next
        For iCount = 1 To 5
            TeamList.Item(League.TeamLoaded).SetDefenseSets(iSetNums(iCount), iCount)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Handles defensive slots 6 to 10: keys def6..def10 are packed into iSetNums(1..5) and written
    ''' back with 5 added, so def7 lands in iSetNums(2) and then in slot 7.
    ''' </summary>
    Public Function loadUpdateDefense2(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iSetNums(5) As Integer
        Dim iCount As Integer
        For iCount = 6 To 10
            iSetNums(iCount - 5) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "def" & CStr(iCount), Nothing))
        Next
        For iCount = 1 To 5
            TeamList.Item(League.TeamLoaded).SetDefenseSets(iSetNums(iCount), iCount + 5)
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Shows a text description for offense set number setchosen in the #offdescription element;
    ''' the numbers follow the same order as the MOTN to 122A columns in loadShowOff.
    ''' </summary>
    Public Function loadShowOffSet(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' description for selected offense
        Dim offset As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "setchosen", Nothing))
        Dim strDesc As String

        ' 0 means no set is chosen and shows a blank paragraph. A number below 0 or above 10
        ' leaves strDesc unassigned, and since concatenating Nothing yields an empty string, the
        ' paragraph is simply empty.
        If offset = 0 Then
            strDesc = " "
        ElseIf offset = 1 Then
            strDesc = "The motion offense is your basic offensive set. It requires movement by players without the ball but keeps the primary post players around the lane while allowing the guards and small forward to roam the outside or cut to the basket."
        ElseIf offset = 2 Then
            strDesc = "The flex offense requires all five players to be good ball handlers and passers. When run correctly easy shots are freed up in the low and high posts for all players but the big men must be able to handle the ball and pass effectively."
        ElseIf offset = 3 Then
            strDesc = "The high post offense draws opposing big men away from the basket while attempting to allow swingmen the opportunity to post up but the downside is your big players will be out of position for offensive rebounds."
        ElseIf offset = 4 Then
            strDesc = "The shuffle offense is a continuous movement offense that really attempts to push the ball into the low and high posts through a series of quick cuts, passes and ball reversal. Works best with guards who are comfortable in the posts."
        ElseIf offset = 5 Then
            strDesc = "The Princeton offense attempts to get as many layups and easy shots as possible through a series of back door basket cuts. A good passing center is crucial to the success of this offense as well as well trained players making good cuts."
        ElseIf offset = 6 Then
            strDesc = "The triangle offense attempts to overload one side of the floor in an attempt to get the ball to a player in the post. It is a more traditional offense in the fact that big guys tend to stay around the basket with guards on the outside."
        ElseIf offset = 7 Then
            strDesc = "The 5 out offense is designed for teams with good perimeter players at all positions. Much of the time the ball is behind the arc allowing for many outside shot attempts with the downside being very few offensive rebound chances."
        ElseIf offset = 8 Then
            strDesc = "The 1-3-1 zone attack is most effective against a 1-3-1 zone defense because it can take advantage of the opportunities in the corners and low posts. Quick passes finding the holes in the zone lead to easy scores."
        ElseIf offset = 9 Then
            strDesc = "The 2-3 zone attack is most effective against a 2-3 zone defense by taking advantage of the opportunities to score outside from the point and the wings as well as inside from the high post if players make smart cuts and passes."
        ElseIf offset = 10 Then
            strDesc = "The 1-2-2 zone attack is most effective against a 1-2-2 or 3-2 zone. The shooting guard will roam the baseline looking for scoring chances in the corners and short corners with the point and post players also able to get good shots."
        End If

        ' Replaces the content of #offdescription with the description inside a light grey
        ' paragraph.
        webui.html("#offdescription", "<p style='color:#D5D6D7'>" & strDesc & "</p>", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Defensive counterpart of loadShowOffSet, writing into #defdescription. Its numbering matches
    ''' the MTM to 221HC columns of loadShowDef, and values outside 0 to 10 give the same empty
    ''' paragraph.
    ''' </summary>
    Public Function loadShowDefSet(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' description for selected defense
        Dim defset As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "setchosen", Nothing))
        Dim strDesc As String

        If defset = 0 Then
            strDesc = " "
        ElseIf defset = 1 Then
            strDesc = "Your basic half court man to man defense, it requires players with strong one on one defensive skills to defend the ball as well as offer help on drives."
        ElseIf defset = 2 Then
            strDesc = "The 2-3 Zone (also called a 2-1-2) does a good job of defending the paint and is good for defensive rebounding but gives up open shots at the wings, point and high posts."
        ElseIf defset = 3 Then
            strDesc = "The 1-3-1 Zone is good for defending outside shooters at the point and wings but allows the offense to attack from the corners and low post."
        ElseIf defset = 4 Then
            strDesc = "The 1-2-2 Zone is good for defending teams that shoot well from the outside however it does allow the offense more opportunities to score from the high posts and corners."
        ElseIf defset = 5 Then
            strDesc = "The 3-2 Zone is similar to a 1-2-2 zone except that there is less pressure on the ball at the top of the key opting instead to take away the high post area."
        ElseIf defset = 6 Then
            strDesc = "A full court man to man press can be effective if you have high energy, athletic players who are good ball defenders. This press will generate the fewest steals but also give up the fewest breaks and will tire the offense."
        ElseIf defset = 7 Then
            strDesc = "The 1-2-1-1 diamond press offers the biggest risk/reward opportunity by trapping the inbound pass, hoping for a quick steal close to the basket. However it can allow for easy baskets against good passing teams."
        ElseIf defset = 8 Then
            strDesc = "The 1-2-2 press attempts to trap midway in the backcourt trying to force a pass that can be stolen around midcourt. Stolen passes don't necessarily result in easy baskets and fewer easy scores are given up as a result."
        ElseIf defset = 9 Then
            strDesc = "The 2-2-1 press is a deceptive press which tries to force a ballhandler into a trap at midcourt. This is the safest of the full court presses in terms of baskets given up but also results in the fewest fast breaks on steals."
        ElseIf defset = 10 Then
            strDesc = "The 2-2-1 HC trap is a trap run in the half court so it's the least taxing on your players. Attempts to trap can be made at the wings and corners although good guards have the ability to pick the trap apart in the half court."
        End If

        webui.html("#defdescription", "<p style='color:#D5D6D7'>" & strDesc & "</p>", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the offense awareness table for the loaded team and returns it as a string holding a
    ''' thead and a tbody. There is one row per roster player, with one cell for each of the ten
    ''' offense sets. It also refills CardOrder in roster order, so whichever of loadShowOff or
    ''' loadShowDef ran last sets that order.
    ''' </summary>
    Public Function loadShowOff(ByVal webui As WebUI, ByVal jsonObj As Object) As Object


        Dim strHTML As New StringBuilder
        Dim strPhysical(10) As String
        Dim strName As String
        Dim j As Integer
        Dim i As Integer

        ClearCardOrder()
        ' Resetting all 15 slots means slots past the current roster hold 0 and are skipped when
        ' rows are built.
        For i = 1 To 15
            intPIDs(i) = 0
            intPos(i) = 100
        Next
        iTotalPlayers = TeamList.Item(League.TeamLoaded).NumPlayers

        'Spot fill the simulator starting lineups
        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            ' Roster slot i gets the player's ID and position; a roster above 15 would index past
            ' the arrays' upper bound, so teams must keep 15 or fewer players here.
            intPIDs(i) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i)
            intPos(i) = PlayerList.Item(intPIDs(i)).Position
        Next

        strHTML.Append("<thead><tr><th>pid</th><th>POS</th><th>PLAYER</th><th>MOTN</th><th>FLEX</th><th>HPST</th><th>SHUF</th><th>PRNC</th><th>TRNG</th><th>5OUT</th><th>131A</th><th>23A</th><th>122A</th></tr></thead>")
        strHTML.Append("<tbody>")

        For i = 1 To iTotalPlayers
            ' Slots whose ID is 0 produce no row and leave their CardOrder entry untouched.
            If intPIDs(i) > 0 Then
                With PlayerList.Item(intPIDs(i))

                    'Order them in a list of players on the team
                    CardOrder(i) = .PlayerID

                    ' The name is the first initial, a period and the last name; Substring(0, 1)
                    ' requires a non-empty first name.
                    strName = .GetFirstName.Substring(0, 1) & ". " & .GetLastName()
                    ' There are three cases. A player whose redshirt is used and current gets a
                    ' red shirt icon after the class year. A used but not current redshirt adds "-
                    ' (R)" inside the brackets. A player who never used one shows the year alone.
                    If .RedshirtUsed Then
                        If .Redshirt Then
                            strName = strName & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                        Else
                            strName = strName & " [" & ConvertToYear(.Experience) & "  - (R)" & "]"
                        End If
                    Else
                        strName = strName & " [" & ConvertToYear(.Experience) & "]"
                    End If

                    ' Cell j is the player's awareness for offense set j, banded by color: 0 grey,
                    ' 1 to 20 red, 21 to 40 orange, 41 to 60 yellow, 61 to 80 olive, above 80
                    ' green. For example, 55 shows yellow, and a negative value would fall in the
                    ' red band because only 0 is tested first.
                    For j = 1 To 10
                        If .GetOffenseAware(j) = 0 Then
                            strPhysical(j) = "<a class='ui tiny grey inverted label'>" & .GetOffenseAware(j) & "</a>"
                        ElseIf .GetOffenseAware(j) <= 20 Then
                            strPhysical(j) = "<a class='ui tiny red inverted label'>" & .GetOffenseAware(j) & "</a>"
                        ElseIf .GetOffenseAware(j) <= 40 Then
                            strPhysical(j) = "<a class='ui tiny orange inverted label'>" & .GetOffenseAware(j) & "</a>"
                        ElseIf .GetOffenseAware(j) <= 60 Then
                            strPhysical(j) = "<a class='ui tiny yellow inverted label'>" & .GetOffenseAware(j) & "</a>"
                        ElseIf .GetOffenseAware(j) <= 80 Then
                            strPhysical(j) = "<a class='ui tiny olive inverted label'>" & .GetOffenseAware(j) & "</a>"
                        Else
                            strPhysical(j) = "<a class='ui tiny green inverted label'>" & .GetOffenseAware(j) & "</a>"
                        End If
                    Next
                    ' The data-sort attributes carry the raw position number and last name beside
                    ' the displayed text, and the player-link anchor carries the player ID in its
                    ' playerID attribute.
                    strHTML.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td>" & strPhysical(1) & "</td><td>" & strPhysical(2) & "</td><td>" & strPhysical(3) & "</td><td>" & strPhysical(4) & "</td><td>" & strPhysical(5) & "</td><td>" & strPhysical(6) & "</td><td>" & strPhysical(7) & "</td><td>" & strPhysical(8) & "</td><td>" & strPhysical(9) & "</td><td>" & strPhysical(10) & "</td></tr>")

                End With
            End If
        Next
        strHTML.Append("</tbody>")

        Return strHTML.ToString
    End Function

    ''' <summary>
    ''' Built the same way as loadShowOff, but the ten value columns come from GetDefenseAware and
    ''' are headed in defensive set number order; it likewise refills CardOrder and the slot arrays.
    ''' </summary>
    Public Function loadShowDef(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim strHTML As New StringBuilder
        Dim strPhysical(10) As String
        Dim strName As String
        Dim j As Integer
        Dim i As Integer

        ClearCardOrder()
        For i = 1 To 15
            intPIDs(i) = 0
            intPos(i) = 100
        Next
        iTotalPlayers = TeamList.Item(League.TeamLoaded).NumPlayers

        'Spot fill the simulator starting lineups
        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            ' The same 15-player limit as in loadShowOff applies to this fill.
            intPIDs(i) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i)
            intPos(i) = PlayerList.Item(intPIDs(i)).Position
        Next

        strHTML.Append("<thead><tr><th>pid</th><th>POS</th><th>PLAYER</th><th>MTM</th><th>23Z</th><th>131Z</th><th>122Z</th><th>32Z</th><th>FCM</th><th>1211P</th><th>122P</th><th>221P</th><th>221HC</th></tr></thead>")
        strHTML.Append("<tbody>")

        For i = 1 To iTotalPlayers
            If intPIDs(i) > 0 Then
                With PlayerList.Item(intPIDs(i))

                    'Order them in a list of players on the team
                    CardOrder(i) = .PlayerID

                    strName = .GetFirstName.Substring(0, 1) & ". " & .GetLastName()
                    If .RedshirtUsed Then
                        If .Redshirt Then
                            strName = strName & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                        Else
                            strName = strName & " [" & ConvertToYear(.Experience) & "  - (R)" & "]"
                        End If
                    Else
                        strName = strName & " [" & ConvertToYear(.Experience) & "]"
                    End If

                    For j = 1 To 10
                        ' Same banding as the offense table, from grey at 0 up to green above 80.
                        If .GetDefenseAware(j) = 0 Then
                            strPhysical(j) = "<a class='ui tiny grey inverted label'>" & .GetDefenseAware(j) & "</a>"
                        ElseIf .GetDefenseAware(j) <= 20 Then
                            strPhysical(j) = "<a class='ui tiny red inverted label'>" & .GetDefenseAware(j) & "</a>"
                        ElseIf .GetDefenseAware(j) <= 40 Then
                            strPhysical(j) = "<a class='ui tiny orange inverted label'>" & .GetDefenseAware(j) & "</a>"
                        ElseIf .GetDefenseAware(j) <= 60 Then
                            strPhysical(j) = "<a class='ui tiny yellow inverted label'>" & .GetDefenseAware(j) & "</a>"
                        ElseIf .GetDefenseAware(j) <= 80 Then
                            strPhysical(j) = "<a class='ui tiny olive inverted label'>" & .GetDefenseAware(j) & "</a>"
                        Else
                            strPhysical(j) = "<a class='ui tiny green inverted label'>" & .GetDefenseAware(j) & "</a>"
                        End If
                    Next
                    strHTML.Append("<tr><td>" & .PlayerID & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td>" & strPhysical(1) & "</td><td>" & strPhysical(2) & "</td><td>" & strPhysical(3) & "</td><td>" & strPhysical(4) & "</td><td>" & strPhysical(5) & "</td><td>" & strPhysical(6) & "</td><td>" & strPhysical(7) & "</td><td>" & strPhysical(8) & "</td><td>" & strPhysical(9) & "</td><td>" & strPhysical(10) & "</td></tr>")

                End With
            End If
        Next
        strHTML.Append("</tbody>")

        Return strHTML.ToString

    End Function

    ''' <summary>
    ''' Highlights the Offensive Strategy button with the team color lightened by 0.15 and makes the
    ''' Defensive Strategy button transparent. Both buttons are fully rewritten on each call,
    ''' through g_webUI rather than the webui argument.
    ''' </summary>
    Public Function loadOffClick(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim strHTML As String

        ' sColor must already have been set by returnItems, because this handler does not compute
        ' it.
        strHTML = "<div class='ui column' style='width:790px; height:100px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        strHTML = strHTML & "<h2 class='ui inverted massive header' style='position:fixed; left:450px; top:235px'>"
        strHTML = strHTML & "<i class='basketball ball icon'></i>"
        strHTML = strHTML & "<div class='content'>"
        strHTML = strHTML & "Offensive Strategy"
        strHTML = strHTML & "<div class='sub header'>Click to view</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</h2>"
        strHTML = strHTML & "</div>"
        g_webUI.html("#btnshowoff", strHTML & "", False)

        strHTML = "<div class='ui column' style='width:790px; height:100px; border-radius: 10px; margin:-14px; background-color: transparent'>"
        ' The fixed left offsets 450 and 1275 place the two headers and match those in
        ' loadDefClick, so the buttons stay in place when the highlight switches.
        strHTML = strHTML & "<h2 class='ui inverted massive header' style='position:fixed; left:1275px; top:235px'>"
        strHTML = strHTML & "<i class='shield alternate icon'></i>"
        strHTML = strHTML & "<div class='content'>"
        strHTML = strHTML & "Defensive Strategy"
        strHTML = strHTML & "<div class='sub header'>Click to view</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</h2>"
        strHTML = strHTML & "</div>"
        g_webUI.html("#btnshowdef", strHTML & "", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of loadOffClick: the defense button gets the lightened team color and the offense
    ''' button turns transparent, again relying on sColor set earlier by returnItems.
    ''' </summary>
    Public Function loadDefClick(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim strHTML As String

        strHTML = "<div class='ui column' style='width:790px; height:100px; border-radius: 10px; margin:-14px; background-color: transparent'>"
        strHTML = strHTML & "<h2 class='ui inverted massive header' style='position:fixed; left:450px; top:235px'>"
        strHTML = strHTML & "<i class='basketball ball icon'></i>"
        strHTML = strHTML & "<div class='content'>"
        strHTML = strHTML & "Offensive Strategy"
        strHTML = strHTML & "<div class='sub header'>Click to view</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</h2>"
        strHTML = strHTML & "</div>"
        g_webUI.html("#btnshowoff", strHTML & "", False)

        strHTML = "<div class='ui column' style='width:790px; height:100px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        strHTML = strHTML & "<h2 class='ui inverted massive header' style='position:fixed; left:1275px; top:235px'>"
        strHTML = strHTML & "<i class='shield alternate icon'></i>"
        strHTML = strHTML & "<div class='content'>"
        strHTML = strHTML & "Defensive Strategy"
        strHTML = strHTML & "<div class='sub header'>Click to view</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</h2>"
        strHTML = strHTML & "</div>"
        g_webUI.html("#btnshowdef", strHTML & "", False)

        Return Nothing
    End Function

End Class
