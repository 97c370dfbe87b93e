Option Strict Off
Option Explicit On

Imports System.Drawing
Imports ElectricUI

Partial Public Class playercard
    Implements ElectricUI.IPageModal
    ''' <summary>
    ''' Fills the page areas for the selected player, PlayerList.Item(g_SelectedPID): ratings,
    ''' player types, awards, career bests, personality traits and scouting notes. It returns a
    ''' dictionary holding display flags, team colors, chart ratings, tendencies, attitudes and
    ''' season-by-season rating series. No return type is declared, so with Option Strict Off the
    ''' function returns Object, which holds that dictionary.
    ''' </summary>
    Function ShowPlayerCardItems()
        ' sstring is the one HTML buffer for the whole function. Each page area is built in it,
        ' written with g_webUI.html, and then sstring is reassigned for the next area: the ratings
        ' grid, the two profile areas in the unknown branch, career bests, personality traits and
        ' the scouting report. A new area must begin with an assignment, not an append, or it will
        ' carry the previous area's markup.
        Dim sstring As String
        ' strOpp carries the five trait texts from the scoring test down to the personality list.
        ' Both branches of that test set indexes 1 to 5, so the list reads no unset entry. A sixth
        ' trait would need a value in both branches and a matching item in the list.
        Dim strOpp(9) As String
        Dim i As Integer
        Dim s As Integer
        ' iRatingSeason(k) is the season ID of chart point k, and column k of iRatingHistory holds
        ' that season's ratings. Every write to either array uses the same k, so the two stay
        ' paired.
        Dim iRatingSeason(30) As Integer
        ' iRatingHistory is indexed by rating row, then by chart point column. The clearing loop
        ' and both fill steps use rows 1 to 8 and columns from 1 upward.
        Dim iRatingHistory(8, 30) As Integer
        ' iRatingCount is both the number of chart points collected so far and the index of the
        ' last one. It is incremented before each write, so the first point lands in column 1.
        Dim iRatingCount As Integer
        Dim y As Integer

        ' pconf is the conference index for both award loops and runs from 1 to
        ' ConferenceList.Count. The second loop also assigns it to end its search early, so
        ' nesting one of these loops inside the other would disturb the outer count.
        Dim pconf As Integer
        ' The chart arrays start unallocated. They are sized with ReDim only once the number of
        ' points is known, and each then goes to the page inside alist.
        Dim xlabels() As Integer
        Dim xseries1() As Integer
        Dim xseries2() As Integer
        Dim xseries3() As Integer
        Dim xseries4() As Integer
        Dim xseries5() As Integer
        Dim xseries6() As Integer
        Dim xseries7() As Integer
        Dim xseries8() As Integer

        ' rsAwardList holds the rows of whichever query ran last: awards first, then scouting
        ' notes, then ratings. Each row is a dictionary from column name to value. The first query
        ' replaces the New list created here before anything reads it.
        Dim rsAwardList As New List(Of Dictionary(Of String, Object))

        ' awardstr collects one icon span for each recognized award, in query order, and is
        ' written to the trophy area after the loop.
        Dim awardstr As String
        ' atotal counts the awards for this player that pass the exclusion filter.
        Dim atotal As Integer

        ' bDO decides whether the current award row is shown and counted. It is set True at the
        ' start of each row, and any exclusion rule clears it.
        Dim bDO As Boolean

        ' Dictionary.Add throws ArgumentException on a repeated key. Each key must therefore be
        ' added exactly once on every path through this function.
        Dim alist As New Dictionary(Of String, Object)

        ' Flags in alist are sent as "Y" or "N" strings rather than Booleans.
        If UseCardOrder = True Then
            ' cardorder mirrors UseCardOrder, which is read here but not changed.
            alist.Add("cardorder", "Y")
        Else
            alist.Add("cardorder", "N")
        End If

        ' ratingmode is League.DisplayMode as stored. The same value chooses between the scaled
        ' and unscaled rating keys further down, so the page gets the mode together with the
        ' numbers it governs.
        alist.Add("ratingmode", League.DisplayMode)

        ' With evaluates PlayerList.Item(g_SelectedPID) once, and every leading-dot member below
        ' reads that same player object. g_SelectedPID must name an existing entry in PlayerList
        ' before this function is called.
        With PlayerList.Item(g_SelectedPID)
            Dim pteam As Integer
            ' pteam is the player's team ID, where 0 means no team. It guards both the coach check
            ' and the color lookup below.
            pteam = .TeamID
            ' Coach calls are allowed only when a coach is loaded, the player is on a team, and
            ' that coach is in coach slot 1 of the team. The team lookup sits inside this test, so
            ' TeamList is never indexed with team 0.
            If League.CoachLoaded > 0 And pteam > 0 Then
                ' Only slot 1 of the team is compared with the loaded coach's ID. A loaded coach
                ' in any other slot of this team, or on another team, gives cancall "N".
                If TeamList.Item(pteam).GetCoachID(1) = League.CoachLoaded Then
                    alist.Add("cancall", "Y")
                Else
                    alist.Add("cancall", "N")
                End If
            Else
                ' This covers both cases, no coach loaded or a player without a team. Either way
                ' the result is "N" and TeamList is not touched.
                alist.Add("cancall", "N")
            End If

            ' A team ID of 0 means the player has no team. Such players get a black primary color
            ' and a white secondary color.
            If pteam > 0 Then
                ' PrimeColor and SecondColor are stored as OLE color integers. FromOle turns each
                ' into a Color, and ToHtml turns that into text usable in CSS.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(pteam).PrimeColor))
                sColor6 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(pteam).SecondColor))
            Else
                ' Players without a team get black on white, the same pair used for the "Black"
                ' case below.
                sColor = "#000000"
                sColor6 = "#FFFFFF"
            End If

            'in case
            If sColor = "Black" Then
                ' ToHtml returns a color name instead of a #RRGGBB string when the color matches a
                ' named one, so a pure black team color arrives as "Black". This step turns it
                ' into hex and also replaces the team's secondary color with white, whatever that
                ' secondary was.
                sColor = "#000000"
                sColor6 = "#FFFFFF"
            End If

            ' The secondary color never ends up black; black in either form becomes mid gray
            ' #999999.
            If sColor6 = "#000000" Or sColor6 = "Black" Then
                sColor6 = "#999999"
            End If

            ' color is the primary after the black normalization above. The trait labels further
            ' down use the same sColor, so the page and the labels agree.
            alist.Add("color", sColor)

            ' The two lighter shades are derived from the primary color with factors 0.3 and 0.7.
            ' sColor through sColor6 are not declared in this function, so they keep their values
            ' after it returns.
            sColor2 = LightenColor(sColor, 0.3)
            ' LightenColor receives sColor after the black normalization, so a black team is
            ' lightened from "#000000" and not from the name.
            sColor3 = LightenColor(sColor, 0.7)

            ' color2 and color3 are the two lightened primaries. color6 is the secondary after the
            ' white and gray substitutions.
            alist.Add("color2", sColor2)
            alist.Add("color3", sColor3)
            alist.Add("color6", sColor6)

            ' A scoring rating above 0 builds the full grid: four shooting cells plus twelve other
            ' ratings. The other branch builds a layout with only three shooting cells, every
            ' value shown as "?", and no progressfg3 bar, although alist still receives an fg3
            ' value.
            If .GetScoring(3) > 0 Then
                ' The known layout starts with a SHOOTING header and sets sstring fresh. Each row
                ' is a statistics block of label and value pairs, followed by a column grid of
                ' empty progress bars in the same order, so the n-th bar sits under the n-th
                ' value. The bars carry no number in the HTML.
                sstring = "<h3>SHOOTING</h3>"
                ' The "four" in the statistics class matches the four column grid that follows,
                ' and every later row pairs "three" with "three". Changing the number of cells in
                ' a row means changing both classes.
                sstring = sstring & "<div class='ui four small statistics' style='margin-top:-10px'>"
                sstring = sstring & "<div class='statistic'>"
                ' All labels and values use the light text color #F3F4F4, and every bar track uses
                ' #232525.
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Inside"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Every rating getter in this function is called with argument 3: here, for the
                ' alist values, and for the appended chart point. That keeps the grid text, the
                ' bar keys and the live chart point on the same readings. The & operator turns the
                ' number into text.
                sstring = sstring & .GetFGI(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Midrange"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetFGJ(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Outside"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetFG3(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Free Throws"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetFT(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                ' Each bar id is "progress" followed by a key that is later added to alist (fgi,
                ' fgj, fg3, ft, scr and so on). Keep the two names aligned when renaming either.
                sstring = sstring & "<div class='ui four column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                ' Left margins alternate. In this four-wide grid the first and third bars have no
                ' shift and the second and fourth move by -10px. In the three-wide grids only the
                ' first bar is unshifted.
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressfgi'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressfgj'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressfg3'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressft'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                ' Each grid except the last closes with a <br> before the next statistics row. The
                ' final Athleticism grid closes without one.
                sstring = sstring & "</div><br>"
                ' Four more rows follow in the same label, value and bar pattern: Scoring, Passing
                ' and Ball Handling; the two rebounding ratings and drawing fouls; defense, blocks
                ' and steals; then discipline, court IQ and athleticism.
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Scoring"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetScoring(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Passing"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetPassing(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Ball Handling"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetHandling(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressscr'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progresspas'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progresshdl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                ' Off. Rebounding reads GetOReb and Def. Rebounding reads GetDReb. Drawing Fouls
                ' reads GetDrawFoul, and its bar id is progressdrfl.
                sstring = sstring & "Off. Rebounding"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetOReb(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Def. Rebounding"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetDReb(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Drawing Fouls"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetDrawFoul(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressorb'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdrb'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdrfl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                ' Defensive Ability comes from GetDefender with bar progressdef, Shot Blocking
                ' from GetBlock with bar progressblk, and Stealing from GetSteal with bar
                ' progressstl.
                sstring = sstring & "Defensive Ability"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetDefender(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Shot Blocking"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetBlock(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Stealing"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetSteal(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdef'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressblk'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressstl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                ' Discipline reads GetDiscipline, Court IQ reads GetBballIQ and Athleticism reads
                ' GetAthletic. Their bars are progressdi, progressiq and progressath.
                sstring = sstring & "Discipline"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetDiscipline(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Court IQ"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetBballIQ(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Athleticism"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & .GetAthletic(3)
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdi'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressiq'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressath'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                ' This closes the last bar grid of the known layout; no <br> follows.
                sstring = sstring & "</div>"
            Else
                ' The unknown layout has no SHOOTING header. Its first row shows three shooting
                ' labels over the bars progressfgi, progressfgj and progressft.
                sstring = "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Inside Shooting"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Every value cell holds the literal "?", so no rating reaches the HTML in this
                ' layout. The alist keys added below still carry the real readings.
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Outside Shooting"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Free Throws"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressfgi'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressfgj'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressft'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                ' From here down, the unknown layout repeats the known layout's last four rows
                ' cell for cell, with "?" in place of each value. A bar id changed in one layout
                ' has to be changed in the other as well.
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Scoring"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Passing"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Ball Handling"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressscr'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progresspas'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progresshdl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Off. Rebounding"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Def. Rebounding"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Drawing Fouls"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressorb'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdrb'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdrfl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Defensive Ability"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Shot Blocking"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Stealing"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdef'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressblk'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressstl'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div><br>"
                sstring = sstring & "<div class='ui three small statistics'>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Discipline"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Court IQ"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='statistic'>"
                sstring = sstring & "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sstring = sstring & "Athleticism"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                sstring = sstring & "?"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui three column grid'>"
                sstring = sstring & "<div class='ui column' style='margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressdi'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressiq'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sstring = sstring & "<div class='ui small indicating progress' style='background-color:#232525' id='progressath'>"
                sstring = sstring & "<div class='bar'></div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
                sstring = sstring & "</div>"
            End If

            ' The ratings area is fully replaced on every call, with whichever layout was built
            ' above.
            g_webUI.html("#ratingsarea", sstring, False)

            ' In display mode 0 the chart values are the ratings multiplied by 10, so a rating of
            ' 7 is sent as 70. Any other mode sends the rating unchanged. The HTML grid above
            ' always shows the unscaled rating.
            If League.DisplayMode = eDisplayMode.RealDraft Then
                ' Both branches add the same sixteen keys in the same order and differ only in the
                ' factor. A key added in one branch and not the other would be missing in one
                ' display mode.
                alist.Add("fgi", .GetFGI(3) * 10)
                alist.Add("fgj", .GetFGJ(3) * 10)
                alist.Add("fg3", .GetFG3(3) * 10)
                alist.Add("ft", .GetFT(3) * 10)
                alist.Add("scr", .GetScoring(3) * 10)
                alist.Add("pas", .GetPassing(3) * 10)
                alist.Add("hdl", .GetHandling(3) * 10)
                alist.Add("orb", .GetOReb(3) * 10)
                alist.Add("drb", .GetDReb(3) * 10)
                alist.Add("def", .GetDefender(3) * 10)
                alist.Add("blk", .GetBlock(3) * 10)
                alist.Add("stl", .GetSteal(3) * 10)
                alist.Add("drfl", .GetDrawFoul(3) * 10)
                alist.Add("di", .GetDiscipline(3) * 10)
                alist.Add("iq", .GetBballIQ(3) * 10)
                alist.Add("ath", .GetAthletic(3) * 10)
            Else
                ' In the unscaled branch a rating of 7 is sent as 7.
                alist.Add("fgi", .GetFGI(3))
                alist.Add("fgj", .GetFGJ(3))
                alist.Add("fg3", .GetFG3(3))
                alist.Add("ft", .GetFT(3))
                alist.Add("scr", .GetScoring(3))
                alist.Add("pas", .GetPassing(3))
                alist.Add("hdl", .GetHandling(3))
                alist.Add("orb", .GetOReb(3))
                alist.Add("drb", .GetDReb(3))
                alist.Add("def", .GetDefender(3))
                alist.Add("blk", .GetBlock(3))
                alist.Add("stl", .GetSteal(3))
                alist.Add("drfl", .GetDrawFoul(3))
                alist.Add("di", .GetDiscipline(3))
                alist.Add("iq", .GetBballIQ(3))
                alist.Add("ath", .GetAthletic(3))
            End If
            ' The player type markup is built from PlayerID and uses the secondary color.
            g_webUI.html("#playertypes", GetTypeCode(.PlayerID, "playercard", sColor6), False)

            ' This is the same gate as the ratings grid: a scoring rating of 0 shows the player as
            ' unknown. In that case the oa1 to oa10 and da1 to da10 keys are never added to alist,
            ' so readers of alist must allow them to be missing.
            If .GetScoring(3) > 0 Then
                ' GetOffenseAware and GetDefenseAware are read at indexes 1 to 10, and index n
                ' becomes key oan or dan. A different range needs the key names changed to match.
                alist.Add("oa1", .GetOffenseAware(1))
                alist.Add("oa2", .GetOffenseAware(2))
                alist.Add("oa3", .GetOffenseAware(3))
                alist.Add("oa4", .GetOffenseAware(4))
                alist.Add("oa5", .GetOffenseAware(5))
                alist.Add("oa6", .GetOffenseAware(6))
                alist.Add("oa7", .GetOffenseAware(7))
                alist.Add("oa8", .GetOffenseAware(8))
                alist.Add("oa9", .GetOffenseAware(9))
                alist.Add("oa10", .GetOffenseAware(10))
                alist.Add("da1", .GetDefenseAware(1))
                alist.Add("da2", .GetDefenseAware(2))
                alist.Add("da3", .GetDefenseAware(3))
                alist.Add("da4", .GetDefenseAware(4))
                alist.Add("da5", .GetDefenseAware(5))
                alist.Add("da6", .GetDefenseAware(6))
                alist.Add("da7", .GetDefenseAware(7))
                alist.Add("da8", .GetDefenseAware(8))
                alist.Add("da9", .GetDefenseAware(9))
                alist.Add("da10", .GetDefenseAware(10))

                ' The three shot-location preferences and the drive preference go to the page
                ' unchanged. This code checks neither their range nor whether they add up to any
                ' total.
                alist.Add("frpost", .PrefPost)
                alist.Add("frmidrange", .PrefJumper)
                alist.Add("frthree", .PrefPerim)
                alist.Add("badrive", .PrefDrive)
                ' The shot share is whatever the drive preference leaves, so a PrefDrive of 65
                ' gives badrive 65 and bashot 35.
                alist.Add("bashot", 100 - .PrefDrive)

                ' attC and attT are the raw attitude values with no banding, unlike the five
                ' traits that follow.
                alist.Add("attC", .AttitudeC)
                alist.Add("attT", .AttitudeT)

                ' Each trait uses bands of 20: 80 and up, 60 to 79, 40 to 59, 20 to 39, and
                ' everything below 20, including negative values. For example, a WorkEthic of 59
                ' reads "Average". strOpp uses only indexes 1 to 5.
                If .Durability >= 80 Then
                    ' Durability 80 reads "Very Durable" and 79 reads "Tough": the tests run from
                    ' the top band down and the first true test wins.
                    strOpp(1) = "Very Durable"
                ElseIf .Durability >= 60 Then
                    strOpp(1) = "Tough"
                ElseIf .Durability >= 40 Then
                    strOpp(1) = "Normal"
                ElseIf .Durability >= 20 Then
                    strOpp(1) = "Injury Prone"
                Else
                    strOpp(1) = "Injures Easily"
                End If
                ' Work ethic uses the same cut points. For example, 20 reads "Questionable" and 19
                ' reads "Pathetic".
                If .WorkEthic >= 80 Then
                    strOpp(2) = "Excellent"
                ElseIf .WorkEthic >= 60 Then
                    strOpp(2) = "Good"
                ElseIf .WorkEthic >= 40 Then
                    strOpp(2) = "Average"
                ElseIf .WorkEthic >= 20 Then
                    strOpp(2) = "Questionable"
                Else
                    strOpp(2) = "Pathetic"
                End If
                ' For personality, 60 reads "Good Guy" and 40 reads "Average".
                If .Personality >= 80 Then
                    strOpp(3) = "Very Likeable"
                ElseIf .Personality >= 60 Then
                    strOpp(3) = "Good Guy"
                ElseIf .Personality >= 40 Then
                    strOpp(3) = "Average"
                ElseIf .Personality >= 20 Then
                    strOpp(3) = "Not Friendly"
                Else
                    strOpp(3) = "Disruptive Force"
                End If
                ' For playing time, 85 reads "Expects Starters Minutes" and 10 reads "Doesn't
                ' Care".
                If .PlayingTime >= 80 Then
                    strOpp(4) = "Expects Starters Minutes"
                ElseIf .PlayingTime >= 60 Then
                    strOpp(4) = "Wants Solid Minutes"
                ElseIf .PlayingTime >= 40 Then
                    strOpp(4) = "Wants To Play"
                ElseIf .PlayingTime >= 20 Then
                    strOpp(4) = "Not Too Concerned"
                Else
                    strOpp(4) = "Doesn't Care"
                End If
                ' For popularity, 45 reads "Average" and 25 reads "Disliked".
                If .Popularity >= 80 Then
                    strOpp(5) = "Fan Favorite"
                ElseIf .Popularity >= 60 Then
                    strOpp(5) = "Popular"
                ElseIf .Popularity >= 40 Then
                    strOpp(5) = "Average"
                ElseIf .Popularity >= 20 Then
                    strOpp(5) = "Disliked"
                Else
                    strOpp(5) = "Hated"
                End If

            Else
                ' With ratings unknown, the offensive and defensive profile areas are emptied, the
                ' tendencies and attitudes are sent as 0, and every trait reads "Unknown". In the
                ' known branch those two areas are not written here.
                sstring = ""

                g_webUI.html("#offprofinfo", sstring, False)
                g_webUI.html("#defprofinfo", sstring, False)

                alist.Add("frpost", 0)
                alist.Add("frmidrange", 0)
                alist.Add("frthree", 0)
                alist.Add("badrive", 0)
                ' In this branch bashot is 0 rather than 100 - PrefDrive, so badrive and bashot
                ' sum to 0 here instead of 100.
                alist.Add("bashot", 0)

                alist.Add("attC", 0)
                alist.Add("attT", 0)

                strOpp(1) = "Unknown"
                strOpp(2) = "Unknown"
                strOpp(3) = "Unknown"
                strOpp(4) = "Unknown"
                strOpp(5) = "Unknown"
            End If

            'AWARDS
            awardstr = ""

            ' atotal is cleared before the award loop and is only incremented inside it.
            atotal = 0
            ' Awards are read newest season first, so the icons appear in that order. The match is
            ' on UniquePID compared as text.
            rsAwardList = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & .UniquePID & "' ORDER BY Season Desc")

            ' With Option Strict Off, rowAward("AwardName") is an Object, so the string
            ' comparisons and the Substring call below bind at run time. Season is used only in
            ' the tooltip text.
            For Each rowAward In rsAwardList
                ' bDO is reset for each row, so an excluded award does not hide the row after it.
                bDO = True
                ' Coach-of-the-year awards and entries whose names start with "Ranked" are kept
                ' off the player's card and out of atotal.
                If rowAward("AwardName") = "WS Coach of the Year" Then
                    ' This is an exact match on the whole award name.
                    bDO = False
                ElseIf rowAward("AwardName").Substring(0, 6) = "Ranked" Then
                    ' The Ranked test looks only at the first six characters, so any name that
                    ' begins with that text is excluded, whatever follows.
                    bDO = False
                Else
                    ' Conference Coach of the Year awards are matched against every conference
                    ' abbreviation and kept off the card. This loop does not stop at a match, so
                    ' it always visits every conference.
                    For pconf = 1 To ConferenceList.Count
                        ' The candidate is the conference abbreviation, one space and "Coach of
                        ' the Year". For an abbreviation "ABC" that gives "ABC Coach of the Year".
                        ' One match in any conference is enough to exclude the row.
                        If rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " Coach of the Year" Then
                            bDO = False
                        End If
                    Next
                End If

                If bDO = True Then
                    ' atotal counts every award that passed the filter, including names that match
                    ' no branch below and so add no icon.
                    atotal = atotal + 1

                    ' Seven fixed names are tested in this order before the conference loop, and
                    ' the first match adds its icon. A row matching a fixed name never reaches the
                    ' conference suffix tests.
                    If rowAward("AwardName") = "All-American 1st Team" Then
                        ' First-team honors use yellow icons; second-team honors use the same icon
                        ' in light gray #d5d5d7.
                        awardstr = awardstr & "&nbsp;<span data-tooltip='All-American 1st Team (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow flag usa icon'></i></span>"
                    ElseIf rowAward("AwardName") = "All-American 2nd Team" Then
                        ' The tooltip text is written out here rather than taken from AwardName. A
                        ' row reaches this branch only when AwardName equals that text, so the
                        ' result is the same.
                        awardstr = awardstr & "&nbsp;<span data-tooltip='All-American 2nd Team (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='flag usa icon' style='color:#d5d5d7'></i></span>"
                    ElseIf rowAward("AwardName") = "Norton Award" Then
                        ' The tooltip is the award name followed by the season in parentheses, so
                        ' a Norton Award in season 12 gives "Norton Award (12)". Every tooltip
                        ' opens at the top right.
                        awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow trophy icon'></i></span>"
                    ElseIf rowAward("AwardName") = League.GetMainTourn & " Tournament Most Outstanding Player" Then
                        ' This name is built from League.GetMainTourn, so the comparison uses the
                        ' tournament name that call returns when the card is shown.
                        awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow id card outline icon'></i></span>"
                    ElseIf rowAward("AwardName") = "WS Player of the Year" Then
                        ' Player, defensive player and freshman of the year use different yellow
                        ' icons: id card, lock and baby.
                        awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow id card icon'></i></span>"
                    ElseIf rowAward("AwardName") = "WS Defensive Player of the Year" Then
                        awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow lock icon'></i></span>"
                    ElseIf rowAward("AwardName") = "WS Freshman of the Year" Then
                        awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow baby icon'></i></span>"
                    Else
                        ' Conference awards are recognized by matching the name against each
                        ' conference abbreviation with a fixed suffix. Names that match no suffix
                        ' are counted in atotal but add no icon.
                        For pconf = 1 To ConferenceList.Count
                            ' For each conference, five suffixes are tested in turn before moving
                            ' to the next conference. The search order is therefore conference
                            ' first, then suffix.
                            If rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " Player of the Year" Then
                                awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow id badge icon'></i></span>"
                                ' Setting the loop variable to the last index makes Next step past
                                ' the end. The search therefore stops at the first conference
                                ' whose award name matches, and each award row adds at most one
                                ' icon.
                                pconf = ConferenceList.Count
                            ElseIf rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " Defensive Player of the Year" Then
                                awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow shield alternate icon'></i></span>"
                                ' Each matching branch ends the search with this same assignment.
                                ' A new suffix branch needs it too, or the loop would go on
                                ' testing the remaining conferences after a match.
                                pconf = ConferenceList.Count
                            ElseIf rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " Freshman of the Year" Then
                                awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow award icon'></i></span>"
                                pconf = ConferenceList.Count
                            ElseIf rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " All-Conference 1st Team" Then
                                awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='yellow medal icon'></i></span>"
                                pconf = ConferenceList.Count
                            ElseIf rowAward("AwardName") = ConferenceList.Item(pconf).GetConfAbbrev & " All-Conference 2nd Team" Then
                                ' Second-team conference honors reuse the medal icon in gray
                                ' #d5d5d7, the same pattern as the All-American pair.
                                awardstr = awardstr & "&nbsp;<span data-tooltip='" & rowAward("AwardName") & " (" & rowAward("Season") & ")' data-position='top right' data-inverted=''><i class='medal icon' style='color:#d5d5d7'></i></span>"
                                pconf = ConferenceList.Count
                            End If
                        Next
                    End If
                End If
            Next

            ' The trophy area is written even when awardstr is empty, so a player with no shown
            ' awards gets an empty area.
            g_webUI.html("#trophyarea", awardstr, False)

            ' Career bests use two columns. The left holds five single-game highs from the player
            ' record; the right holds five achievement counts.
            sstring = "<div class='ui two column grid'>"
            sstring = sstring & "<div class='ui column'>"
            sstring = sstring & "<div class='ui bulleted list'>"
            ' Each high is joined as it stands, with no number formatting.
            sstring = sstring & "<div class='item'><b>Points : </b>" & .HighPoints & "</div>"
            sstring = sstring & "<div class='item'><b>Assists : </b>" & .HighAssists & "</div>"
            sstring = sstring & "<div class='item'><b>Rebounds : </b>" & .HighRebounds & "</div>"
            sstring = sstring & "<div class='item'><b>Blocks : </b>" & .HighBlocks & "</div>"
            sstring = sstring & "<div class='item'><b>Steals : </b>" & .HighSteals & "</div>"
            sstring = sstring & "</div>"
            sstring = sstring & "</div>"
            sstring = sstring & "<div class='ui column'>"
            sstring = sstring & "<div class='ui bulleted list'>"
            ' Double and triple doubles come from CurrentStatsList keyed by PlayerID. The other
            ' career bests come from the player record itself.
            sstring = sstring & "<div class='item'><b>Double Doubles : </b>" & CurrentStatsList.Item(.PlayerID).DoubleDoubles & "</div>"
            sstring = sstring & "<div class='item'><b>Triple Doubles : </b>" & CurrentStatsList.Item(.PlayerID).TripleDoubles & "</div>"
            ' Player of the Game and Player of the Week are counts read straight from the player
            ' record.
            sstring = sstring & "<div class='item'><b>Player of the Game : </b>" & .PlayerOfGame & "</div>"
            sstring = sstring & "<div class='item'><b>Player of the Week : </b>" & .PlayerOfWeek & "</div>"
            ' + binds tighter than &, so the two monthly counts are added before being joined to
            ' the text. A player with 2 Player of the Month and 1 Rookie of the Month awards shows
            ' 3.
            sstring = sstring & "<div class='item'><b>Player of the Month : </b>" & .PlayerOfMonth + .RookieOfMonth & "</div>"
            sstring = sstring & "</div>"
            sstring = sstring & "</div>"
            sstring = sstring & "</div>"

            g_webUI.html("#careerbests", sstring, False)

            ' Every trait label uses the team's primary color as its background, with white text.
            sstring = "<div class='ui list'>"

            sstring = sstring & "<div class='item'>"
            ' Each label is a fixed 130px wide so the trait texts line up in one column. The trait
            ' text follows the label inside the same item.
            sstring = sstring & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:130px'>Durability</div>"
            ' The index order must match the trait order set above: 1 Durability, 2 Work Ethic, 3
            ' Personality, 4 Playing Time, 5 Popularity.
            sstring = sstring & strOpp(1)
            sstring = sstring & "</div><br>"
            sstring = sstring & "<div class='item'>"
            sstring = sstring & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:130px'>Work Ethic</div>"
            sstring = sstring & strOpp(2)
            sstring = sstring & "</div><br>"
            sstring = sstring & "<div class='item'>"
            sstring = sstring & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:130px'>Personality</div>"
            sstring = sstring & strOpp(3)
            sstring = sstring & "</div><br>"
            sstring = sstring & "<div class='item'>"
            sstring = sstring & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:130px'>Playing Time</div>"
            sstring = sstring & strOpp(4)
            sstring = sstring & "</div><br>"
            sstring = sstring & "<div class='item'>"
            sstring = sstring & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:130px'>Popularity</div>"
            sstring = sstring & strOpp(5)
            sstring = sstring & "</div><br>"
            sstring = sstring & "</div>"

            g_webUI.html("#personalitytraits", sstring, False)

            ' sstring is emptied here so the scouting area receives only this section's text.
            sstring = ""
            ' With no coach loaded, sstring stays empty and the scouting area is cleared.
            If League.CoachLoaded > 0 Then
                ' Scouting notes come from the loaded coach's own database and are keyed by
                ' g_SelectedPID. The award and rating queries match on UniquePID instead. Only the
                ' first row is read.
                rsAwardList = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM Scouted WHERE PlayerID = " & g_SelectedPID)
                ' When a row exists, its Strengths and Weaknesses are used. When there is no row,
                ' the fixed message is shown.
                If rsAwardList.Count > 0 Then
                    ' With both fields filled, the text is Strengths, two line breaks, then
                    ' Weaknesses. With both empty, the area ends up cleared even though a row
                    ' exists.
                    If rsAwardList(0)("Strengths") <> "" Then
                        sstring = sstring & rsAwardList(0)("Strengths")
                    End If
                    ' If Strengths is empty but Weaknesses is not, the text begins with the two
                    ' line breaks.
                    If rsAwardList(0)("Weaknesses") <> "" Then
                        sstring = sstring & "<br><br>" & rsAwardList(0)("Weaknesses")
                    End If
                Else
                    ' This is an assignment, not an append, but sstring is still empty at this
                    ' point, so the message stands alone.
                    sstring = "You do not have a scouting report on this player."
                End If
            End If

            ' The scouting area is written in every case, so it is refreshed or cleared on each
            ' call.
            g_webUI.html("#scoutingreport", sstring, False)

            'only gets by seasons when the player actually exists instead of preparing them.
            For i = 1 To 30
                ' Clears slots 1 to 30 before filling. Index 0 of iRatingSeason is never set and
                ' keeps its default of 0.
                iRatingSeason(i) = 0
                ' Rows 1 to 8 of column i are cleared, the same rows the fill code writes.
                For s = 1 To 8
                    iRatingHistory(s, i) = 0
                Next s
            Next i
            ' The point count restarts at 0 before the ratings query, so the first stored row goes
            ' into column 1.
            iRatingCount = 0

            ' Rows come in ascending SeasonID, so the last stored row is the latest season; the
            ' current-season check below relies on this. rsAwardList is reused for every query,
            ' and its earlier contents are replaced.
            rsAwardList = g_gameDB.loadDataListSQL("SELECT * FROM Ratings WHERE PlayerID = '" & .UniquePID & "' ORDER BY SeasonID")
            ' The rating rows are ordered by SeasonID, while the award query orders by Season.
            If rsAwardList.Count > 0 Then
                For Each rowAward In rsAwardList
                    ' iRatingSeason and iRatingHistory stop at index 30. The history can hold at most 30
                    ' points, counting the appended current season. A 31st point raises
                    ' IndexOutOfRangeException.
                    iRatingCount = iRatingCount + 1
                    ' With Option Strict Off, the row value is converted to Integer at run time,
                    ' and a value that cannot convert raises InvalidCastException.
                    iRatingSeason(iRatingCount) = rowAward("SeasonID")
                    ' iRatingHistory rows 1 to 8 are, in order: Scoring, Passing, Handling, OReb, DReb,
                    ' Block, Steal, Defender. The x series sent to the page follow the same order.
                    iRatingHistory(1, iRatingCount) = rowAward("Scoring")
                    iRatingHistory(2, iRatingCount) = rowAward("Passing")
                    iRatingHistory(3, iRatingCount) = rowAward("Handling")
                    iRatingHistory(4, iRatingCount) = rowAward("OReb")
                    iRatingHistory(5, iRatingCount) = rowAward("DReb")
                    iRatingHistory(6, iRatingCount) = rowAward("Block")
                    iRatingHistory(7, iRatingCount) = rowAward("Steal")
                    iRatingHistory(8, iRatingCount) = rowAward("Defender")
                Next
            End If

            ' With no rating rows iRatingCount is still 0, and iRatingSeason(0) is never written, so it
            ' holds 0. The current season is then always appended unless League.SeasonID is itself
            ' 0. With rows, the last entry is the latest stored season, because the query sorts by
            ' SeasonID. If that season is not the current one, the live ratings are appended as
            ' one more point.
            If iRatingSeason(iRatingCount) <> League.SeasonID Then
                ' With stored seasons 3 and 4 and League.SeasonID 5, the count goes from 2 to 3
                ' and point 3 is season 5 with the live ratings. With stored seasons 3 to 5 in
                ' season 5, nothing is appended and the stored season-5 row stands in for the live
                ' ratings.
                iRatingCount = iRatingCount + 1
                iRatingSeason(iRatingCount) = League.SeasonID
                'use current ones?  auto update player should handle this
                iRatingHistory(1, iRatingCount) = .GetScoring(3)
                ' The live current-season point uses the same eight ratings in the same row order
                ' as the stored rows.
                iRatingHistory(2, iRatingCount) = .GetPassing(3)
                iRatingHistory(3, iRatingCount) = .GetHandling(3)
                iRatingHistory(4, iRatingCount) = .GetOReb(3)
                iRatingHistory(5, iRatingCount) = .GetDReb(3)
                iRatingHistory(6, iRatingCount) = .GetBlock(3)
                iRatingHistory(7, iRatingCount) = .GetSteal(3)
                iRatingHistory(8, iRatingCount) = .GetDefender(3)
            End If

            ' ReDim to iRatingCount gives indexes 0 to iRatingCount, but the loop below fills only 1 to
            ' iRatingCount. So every chart array starts with a 0 entry. For example, with stored
            ' seasons 3 and 4 in season 5, xlabels becomes {0, 3, 4, 5} and each series has four
            ' values, the first of them 0.
            ReDim xlabels(iRatingCount)
            ReDim xseries1(iRatingCount)
            ReDim xseries2(iRatingCount)
            ReDim xseries3(iRatingCount)
            ReDim xseries4(iRatingCount)
            ReDim xseries5(iRatingCount)
            ReDim xseries6(iRatingCount)
            ReDim xseries7(iRatingCount)
            ReDim xseries8(iRatingCount)
            ' With no rating rows and League.SeasonID 0, iRatingCount stays 0. Each array is then
            ' ReDim'd to a single 0 entry, and this loop does not run.
            For y = 1 To iRatingCount
                ' xlabels(y) and entry y of every series come from the same column y, so each
                ' season label stays aligned with its values point by point.
                xlabels(y) = iRatingSeason(y)
                xseries1(y) = iRatingHistory(1, y)
                xseries2(y) = iRatingHistory(2, y)
                xseries3(y) = iRatingHistory(3, y)
                xseries4(y) = iRatingHistory(4, y)
                xseries5(y) = iRatingHistory(5, y)
                xseries6(y) = iRatingHistory(6, y)
                xseries7(y) = iRatingHistory(7, y)
                xseries8(y) = iRatingHistory(8, y)
            Next y

            ' xlabels holds season IDs. xscr through xdef carry iRatingHistory rows 1 to 8, each with the
            ' leading 0 at index 0.
            alist.Add("xlabels", xlabels)
            ' Only the eight ratings with stored history get a series. The keys reuse the grid
            ' keys with an x prefix (xscr for scr, xhdl for hdl, xdef for def), and each must
            ' carry the iRatingHistory row of that same rating.
            alist.Add("xscr", xseries1)
            alist.Add("xpas", xseries2)
            alist.Add("xhdl", xseries3)
            alist.Add("xorb", xseries4)
            alist.Add("xdrb", xseries5)
            alist.Add("xblk", xseries6)
            alist.Add("xstl", xseries7)
            alist.Add("xdef", xseries8)

        End With


        ' The page areas have all been written before alist is returned. On the unknown-rating
        ' path the oa and da keys are absent; every other key in this function is added on each
        ' path.
        Return alist
    End Function

End Class
