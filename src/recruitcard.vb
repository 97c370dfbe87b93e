Imports ElectricUI
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Recruit card page for the recruit in g_SelectedPID. ShowRecruitCard builds the header strip.
''' ShowRecruitCardItems builds the grades, priorities, school interest, rankings, list buttons and
''' notes, then calls SetupActions for the action buttons. The load* methods carry out those actions
''' against the loaded coach's team. The text exchange runs through ShowText, loadRCResponse and
''' EndCall.
''' </summary>
Public Class recruitcard
    Implements IPageModal

    ''' <summary>
    ''' Header gradient colours, kept on the instance but rewritten on every ShowRecruitCard call.
    ''' </summary>
    Private sColor As String
    ''' <summary>
    ''' Second team colour as an HTML string. Only ShowRecruitCard reads it, to pick the second pair
    ''' of gradient stops. The black-primary case overwrites it with #FFFFFF before the white check
    ''' runs, so a black team always gets the grey second pair, whatever its real secondary colour
    ''' is.
    ''' </summary>
    Private sColor2 As String

    ''' <summary>
    ''' Indexes 2 to 5 hold the film, live scouting, hosting and home visit prices for the current
    ''' recruit and team, filled by SetupActions. loadRCFilm, loadRCScoutLive, loadRCHost and
    ''' loadRCVisit charge these stored values. SetupActions must therefore have run for the same
    ''' recruit first. Otherwise the charge is whatever the last card left here, or zero on a fresh
    ''' page.
    ''' </summary>
    Private iCosts(5) As Integer
    ''' <summary>
    ''' Recruit id taken from g_SelectedPID when a text exchange starts. The response handlers read
    ''' this field, not g_SelectedPID, for the rest of the exchange.
    ''' </summary>
    Private iCallerList As Integer
    ''' <summary>
    ''' Topic chosen in the text exchange: 1 personal, 2 school, 3 the extra-reasons offers. It is 0
    ''' until a topic is picked.
    ''' </summary>
    Private iSubjectList As Integer
    ''' <summary>
    ''' Cleared to zero by ShowText at the start of each exchange.
    ''' </summary>
    Private iChoice(3) As Integer
    ''' <summary>
    ''' State of the text exchange. 'recruitinstruct1' means the topic menu is showing, 'recruit_ok'
    ''' means a topic was picked, 'recruit_noint' means the recruit opened with no interest, and
    ''' empty means the exchange is over. During a school pitch it briefly holds the topic wording
    ''' for the reply, then goes back to 'recruit_ok'.
    ''' </summary>
    Private sType As String
    ''' <summary>
    ''' bHC is set when the user is the team's head coach. Failing that, bRecC is set when the user
    ''' is the coach in the slot GetAssignedCoach(1) gives, so the two are never both True. Both are
    ''' refreshed by ShowRecruitCardItems and SetupActions and read later by UpdateQuestionsLeft and
    ''' the button builders.
    ''' </summary>
    Private bHC As Boolean
    ''' <summary>
    ''' bRecC opens the call list, watch list, film, live scouting and hosting buttons alongside
    ''' bHC. Scholarship offer and revoke, home visits and texting check bHC alone, so an assigned
    ''' coach sees those four disabled.
    ''' </summary>
    Private bRecC As Boolean
    ''' <summary>
    ''' Texting allowance shown as a percent of 20 questions; 13 left gives 65.
    ''' </summary>
    Private iTime As Integer

    ' Pagemodal overridables
    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        ' The link must carry a recruitID entry. The Dictionary indexer throws
        ' KeyNotFoundException when the key is missing, and CInt throws when the value cannot be
        ' turned into an Integer. Either way g_SelectedPID is left unchanged.
        g_SelectedPID = CInt(queryStringParams("recruitID"))
        ' Array.IndexOf returns the array index, and the previous and next methods use that index
        ' directly as the CardOrder slot. An id that is not in CardOrder gives -1. ShowLastRecruit
        ' then takes its wrap branch and jumps to the last filled slot.
        CardLocation = Array.IndexOf(CardOrder, g_SelectedPID) ' previous/next step from this card's slot
    End Sub

    ' Pagemodal overridables
    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad

    End Sub

    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown
    End Sub
    ''' <summary>
    ''' Fills the window title regions with the league name (with its logo when the file exists) and
    ''' the game date, then builds the card header. ShowRecruitCardItems fills the rest of the card.
    ''' </summary>
    Public Sub OnShow(webUI As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        Dim sLeagueText As String
        Dim sToday As String
        ' Read once and used in both branches below, so the name appears whether or not the logo
        ' is found.
        sLeagueText = League.GetLeagueName
        ' The logo tag is only added when the image exists on disk, so a league without one shows
        ' plain text.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            ' The disk check and the image URL both take the file from the assn/ subfolder under
            ' the GetLeagueLogoPath name. The image is drawn 27 pixels tall and vertically
            ' centred, with the league name after it.
            webUI.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeagueText)
        Else
            webUI.setCenterWindowRegion(sLeagueText)
        End If

        ' GetToday supplies the finished date text, which goes straight into the right-hand title
        ' region.
        sToday = GetToday()

        webUI.setRightWindowRegion(sToday)

        ' Only the header strip is built here. The grades, lists, notes and action buttons come
        ' from ShowRecruitCardItems, which this method does not call.
        ShowRecruitCard()
        ' Runs only after ShowRecruitCard has written #recruitcardheader, so the page script
        ' starts against the new header markup.
        g_webUI.executeJavaScript("vbDisplayRecruitCard()")
    End Sub

    ''' <summary>
    ''' No cleanup runs on close. iCosts, sType, iCallerList and the coach flags keep their values
    ''' on the instance until the next card or exchange rewrites them.
    ''' </summary>
    Public Sub OnClose(webUI As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
    End Sub

    ''' <summary>
    ''' Builds the header strip for g_SelectedPID and writes it to #recruitcardheader in one
    ''' assignment. Declared without a return type and with no Return, so callers get Nothing.
    ''' </summary>
    Private Function ShowRecruitCard()

        Dim sReg As String
        Dim sCardHeader As String

        Dim sCardHeaderIcon As String
        ' sFlagClass receives the markup from GetFlagCode. sRankColor, despite its name, receives
        ' the star rating markup from GetPCRatingStarCodeMed, not a colour.
        Dim sFlagClass, sRankColor As String
        Dim rName As String


        ' Formatted strings for the vitals column. rPos is uppercased when it is assigned, rHome
        ' and rClass only where they are written out, and rGPA keeps its case.
        Dim rClass, rPos, rHome, rGPA As String
        Dim rSchoolLogo As String

        ' Slot 1 takes the national overall rank, slot 2 the national position rank, and slot 3
        ' the star count derived from slot 1. Slot 0 is not used.
        Dim rStars(3) As Integer
        Dim rJersey As String

        Dim recruitTeamID As Integer

        ' The four gradient stops. They go into the CSS in the order sP2Color2, sP2Color,
        ' sP1Color2, sP1Color, so the secondary shades come first.
        Dim sP1Color, sP1Color2, sP2Color, sP2Color2 As String

        ' Local flags. bIsWatched marks presence in report 6 and picks the top prospect label.
        ' bIsScouted marks points spent by this team and unlocks the GPA early.
        Dim bIsWatched, bIsScouted As Boolean

        ' Team id whose name, logo and colours take over the header, or 0 to keep the high school
        ' or international look.
        Dim r1 As Integer

        Dim objRecruit As clsRecruit
        ' With no loaded coach the team id is 0, so the points-spent check below asks about team 0
        ' and the early GPA stays hidden unless that call reports points.
        If League.CoachLoaded > 0 Then
            recruitTeamID = CoachList.Item(League.CoachLoaded).TeamID
        Else
            recruitTeamID = 0
        End If

        bIsWatched = False

        ' RecruitList is keyed by the recruit id held in g_SelectedPID, and every field on the
        ' strip comes from this one object.
        objRecruit = RecruitList(g_SelectedPID)
        sReg = GetRegionByGroup(objRecruit.GetHomeState)

        ' Any points spent by this team count as scouted; here that only unlocks the GPA before
        ' day 274.
        If objRecruit.GetPointsSpent(recruitTeamID) > 0 Then
            ' No Else is needed, because a local Boolean starts False in Visual Basic.
            bIsScouted = True
        End If

        ' Presence among the 150 entries of report 6 marks the recruit as a top prospect in the
        ' header label.
        For i As Integer = 1 To 150
            ' There is no early exit, so all 150 slots are read even after a match. A match in any
            ' slot sets the flag, and a later non-match never clears it.
            If RecruitReportList.Item(6).GetPlayer(i) = objRecruit.RecruitID Then
                bIsWatched = True
            End If
        Next

        ' The committed school's name, logo and colours take over the header only for a verbal or
        ' a qualified signing. A signed recruit who did not qualify keeps the high school look.
        If objRecruit.Verbal = True Or (objRecruit.Signed = True And objRecruit.Qualified = True) Then
            ' CommittedTeam is used as a TeamList key just below. It must therefore name a real
            ' team whenever this branch is taken with a value above 0.
            r1 = objRecruit.CommittedTeam
        Else
            r1 = 0
        End If

        If r1 > 0 Then
            ' The committed school's name replaces the high school name in the caption, and the
            ' same school's logo is used as both the watermark and the caption icon.
            rName = TeamList.Item(r1).GetSchoolName
            ' The logo path is relative to graphics/logos. The same URL serves the large faded
            ' watermark and the 25-pixel caption icon.
            rSchoolLogo = "disk://graphics/logos/" & TeamList.Item(r1).GetLogoPath
            ' ColorTranslator.ToHtml returns a colour name rather than a hex code for a known
            ' named colour. Black and white can therefore arrive as 'Black' or 'White', and are
            ' matched by name below.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(r1).PrimeColor))
            ' FromOle turns the stored OLE colour integer into a Color, and ToHtml turns that into
            ' the string that the name and hex comparisons below work on.
            sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(r1).SecondColor))

            ' A black primary gets a grey second stop so the gradient is not flat black.
            If sColor = "Black" Then
                ' Both colours are replaced here. Because sColor2 becomes #FFFFFF, the white check
                ' below also fires, so a black team's stops read #333333, #666666, #666666,
                ' #000000 whatever its real secondary colour is.
                sColor = "#000000"
                sColor2 = "#FFFFFF"
                sP1Color = sColor
                sP1Color2 = "#666666"
            Else
                ' A non-black primary keeps its own shade as the last stop and pairs with
                ' near-black #111111 as the third.
                sP1Color = sColor
                sP1Color2 = "#111111"
            End If
            ' A white secondary colour is replaced with greys, so the gradient behind the white
            ' header text never reaches white. The check covers 'white', 'White' and the hex form.
            If sColor2 = "white" Or sColor2 = "White" Or sColor2 = "#FFFFFF" Then
                sP2Color = "#666666"
                sP2Color2 = "#333333"
            Else
                ' Any other secondary is used as is and pairs with #333333. For a team with a red
                ' secondary, the stops run #333333, Red, #111111, primary.
                sP2Color = sColor2
                sP2Color2 = "#333333"
            End If
        Else
            ' Country 1 is the only case given a high school name and a home town; every other
            ' country is treated as international.
            If objRecruit.Country = 1 Then
                ' GetHighSchool holds only the school's name; the ' High School' suffix is added
                ' here. A name of 19 characters becomes 31, which trips the smaller 14px caption
                ' below.
                rName = objRecruit.GetHighSchool & " High School"
            Else
                rName = "International Recruit"
            End If
            ' One fixed association logo is used for every uncommitted or unqualified recruit,
            ' whether domestic or international.
            rSchoolLogo = "disk://graphics/logos/assn/DDSCB.png"


            ' Fixed dark palette for uncommitted recruits. The gradient reads #111111, #333333,
            ' #666666, #000000 from the first stop to the last, the same order as a black team but
            ' with a darker opening shade.
            sColor = "#000000"
            sColor2 = "#FFFFFF"
            sP1Color = sColor
            sP1Color2 = "#666666"
            sP2Color = "#333333"
            sP2Color2 = "#111111"

        End If

        ' Recruits whose photo comes from the fac/ folder, or who use the default image, get the
        ' jersey overlay; others get an empty image source.
        If objRecruit.GetPhoto.Substring(0, 4) = "fac/" Or objRecruit.GetPhoto = "default.png" Then
            ' In Visual Basic, Or evaluates both sides, and Substring(0, 4) throws
            ' ArgumentOutOfRangeException for a path shorter than four characters. GetPhoto
            ' therefore has to be at least four characters long, even for default.png, which is
            ' eleven.
            rJersey = "disk://graphics/players/jerseys/FA.png"
        Else
            ' An empty src leaves the overlay layer blank over the photo.
            rJersey = ""
        End If

        ' The label checks run in order and later ones overwrite earlier ones. A verbal without
        ' signing beats the top prospect label, a signing beats both, and Did Not Qualify shows
        ' only when neither applies.
        If bIsWatched = True Then
            ' Top prospect status comes from the report 6 scan above. The label can still be
            ' replaced by the verbal, signed or not-qualified checks that follow.
            sCardHeader = "<div class='ui yellow mini label' style='margin-left:20px'><i class='yellow certificate icon'></i>Undecided Top Prospect</div>"
        Else
            ' Plain label for a recruit outside report 6. It survives only when he is not a
            ' pending verbal, not signed and not marked unqualified.
            sCardHeader = "<div class='ui white mini label' style='margin-left:20px'>Undecided</div>"
        End If
        ' A verbal that is not yet signed shows an olive label with the committed school's name,
        ' replacing either undecided label.
        If objRecruit.Verbal = True And objRecruit.Signed = False Then
            ' TeamList.Item(CommittedTeam) is read whenever Verbal is set without a signing, so a
            ' verbal recruit needs a valid committed team or this lookup fails.
            sCardHeader = "<div class='ui olive mini label' style='margin-left:20px'><i class='white comment medical icon'></i>Verbal : " & TeamList.Item(objRecruit.CommittedTeam).GetSchoolName & "</div>"
        Else
            ' A signing takes this branch whether or not the recruit qualified. An unqualified
            ' signee therefore still reads Signed LOI with his school's name, while the header
            ' keeps the high school colours and logo chosen earlier.
            If objRecruit.Signed = True Then
                sCardHeader = "<div class='ui green mini label' style='margin-left:20px'><i class='white graduation cap icon'></i>Signed LOI : " & TeamList.Item(objRecruit.CommittedTeam).GetSchoolName & "</div>"
            Else
                ' Reached only when the recruit is neither a pending verbal nor signed. Did Not
                ' Qualify then replaces either undecided label.
                If objRecruit.Qualified = False Then
                    sCardHeader = "<div class='ui red mini label' style='margin-left:20px'><i class='white times icon'></i>Did Not Qualify</div>"
                End If
            End If
        End If

        ' Only Year 0 and Year 2 get a class label here; any other year leaves rClass unassigned.
        If objRecruit.Country = 1 Then
            ' Year 0 reads as a high school senior and Year 2 as a junior college sophomore; these
            ' are the only two domestic labels.
            If objRecruit.Year = 0 Then
                rClass = "HIGH SCHOOL SR"
            Else
                If objRecruit.Year = 2 Then
                    rClass = "JUCO SO"
                End If
            End If
            ' Domestic recruits show town and state joined by a comma, uppercased when written.
            rHome = objRecruit.GetHomeTown & ", " & objRecruit.GetHomeState
        Else
            rClass = "INTERNATIONAL"
            ' Recruits from other countries show only the GetHomeState value, with no town.
            rHome = objRecruit.GetHomeState
        End If
        ' ConvertPosition turns Position into its display text, which is uppercased here once and
        ' then reused in both caption variants.
        rPos = UCase(ConvertPosition(objRecruit.Position))
        ' From day 274, GPA is shown for every recruit, with the SAT added for Year 0. Before that
        ' only scouted recruits show a GPA. Day 274 is also when SetupActions starts checking the
        ' SAT against the team minimum.
        If League.GameDate > 273 Then
            ' Format with '0.0' rounds to one decimal place, so a GPA of 3.46 shows as 3.5 GPA.
            rGPA = Format(objRecruit.GPA, "0.0") & " GPA"
            ' Only Year 0 recruits get the SAT in brackets, e.g. '3.5 GPA (SAT : 1240)'. A Year 2
            ' recruit shows the GPA alone even after day 274.
            If objRecruit.Year = 0 Then rGPA &= " (SAT : " & objRecruit.SAT & ")"
        Else
            ' Here bIsScouted is True only when this team has spent points on the recruit, unlike
            ' ShowRecruitCardItems, which uses the coach's RecruitSkills row.
            If bIsScouted = True Then
                rGPA = Format(objRecruit.GPA, "0.0") & " GPA"
            Else
                ' Before day 274 an unscouted recruit shows an empty GRADES entry rather than a
                ' placeholder.
                rGPA = ""
            End If
        End If

        ' The flag markup follows the position in the caption line, after two non-breaking spaces.
        sFlagClass = GetFlagCode(objRecruit.RecruitID, 3)

        ' Only slot 1 feeds the star count below.
        rStars(1) = objRecruit.GetWSSNRank(1)
        rStars(2) = objRecruit.GetWSSNRank(2)

        ' Stars from national rank: 1 to 25 gives five, 26 to 125 four, 126 to 400 three, 401 to
        ' 800 two, anything worse one, and unranked (0) none. A rank of 90 gives four stars.
        If rStars(1) <= 25 Then
            rStars(3) = 5
        Else
            If rStars(1) <= 125 Then
                rStars(3) = 4
            Else
                If rStars(1) <= 400 Then
                    rStars(3) = 3
                Else
                    If rStars(1) <= 800 Then
                        rStars(3) = 2
                    Else
                        rStars(3) = 1
                    End If
                End If
            End If
        End If
        ' This must come after the ladder. A rank of 0 passes the first test (0 <= 25) and would
        ' otherwise get five stars. A negative rank is also cleared to none.
        If rStars(1) <= 0 Then rStars(3) = 0

        ' The star helper takes twice the star count, so four stars are passed as 8.
        sRankColor = GetPCRatingStarCodeMed((rStars(3) * 2), "#FFFFFF")

        ' Four stops, with the darker secondary shades first; the 400% background size gives the
        ' CSS animation room to pan across them.
        sCardHeaderIcon = "<div style='width:1720px; margin-top:-17px; margin-left:-17px; background: linear-gradient(-45deg, " & sP2Color2 & ", " & sP2Color & ", " & sP1Color2 & ", " & sP1Color & "); background-size: 400% 400%; animation : gradient 10s ease infinite;'>"

        ' Relative positioning lets the watermark logo sit absolutely inside the 200px strip.
        ' Overflow hidden clips the 400px image to that height, so only a slice of the logo shows.
        sCardHeaderIcon &= "<div class='ui six column grid' style='height:200px; overflow:hidden; position:relative;'>"

        sCardHeaderIcon &= "<div class='ui column' style='width:3%'>"
        ' The 400px logo at 20% opacity is shifted up 100px, so only its lower part shows behind
        ' the photo and name.
        sCardHeaderIcon &= "<img style='position:absolute; left:75px; top:-100px; width:400px; height:400px; opacity:0.2' src=" & rSchoolLogo & ">"
        sCardHeaderIcon &= "</div>"

        ' Photo column. The recruit image and the jersey overlay sit in sibling divs under one
        ' parent, so the overlay can cover the photo.
        sCardHeaderIcon &= "<div class='ui column' style='width:12%'>"
        sCardHeaderIcon &= "<div class='image' style='margin-top:17px'>"
        sCardHeaderIcon &= "<div class='parent'>"
        sCardHeaderIcon &= "<div class='imgPhoto'>"
        ' The photo path comes straight from GetPhoto under graphics/players, the same path used
        ' for the text exchange portrait.
        sCardHeaderIcon &= "<image src='disk://graphics/players/" & objRecruit.GetPhoto & "' style='max-width:231px; max-height:169px';>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='imgJersey'>"
        ' rJersey is either the jersey image or the empty string chosen earlier, so non-fac photos
        ' get a blank overlay.
        sCardHeaderIcon &= "<image src='" & rJersey & "' style='max-width:231px; max-height:169px'>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"

        sCardHeaderIcon &= "<div class='ui column' style='width:26%'>"
        ' The first name is on its own line. The last name below is pulled up under it by a
        ' negative top margin of 70 or 67 pixels.
        sCardHeaderIcon &= "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase(objRecruit.GetFirstName) & " </p>"
        ' Last names longer than 13 characters drop from 50px to 45px, with the offset nudged to
        ' keep the line in place.
        If objRecruit.GetLastName.Length <= 13 Then
            sCardHeaderIcon &= "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase(objRecruit.GetLastName) & "</b></p>"
        Else
            sCardHeaderIcon &= "<p style='font-family:Oswald; font-size:45px; color:#FFFFFF; margin-top:-67px'><b>" & UCase(objRecruit.GetLastName) & "</b></p>"
        End If
        ' School names of 30 characters or more drop the caption to 14px.
        If rName.Length >= 30 Then
            sCardHeaderIcon &= "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & rSchoolLogo & "><div class='content' style='font-size:14px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & rName & " - " & rPos & "&nbsp;&nbsp;" & sFlagClass & "</div></div>"
        Else
            sCardHeaderIcon &= "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & rSchoolLogo & "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & rName & " - " & rPos & "&nbsp;&nbsp;" & sFlagClass & "</div></div>"
        End If
        ' The status label chosen earlier (undecided, top prospect, verbal, signed or not
        ' qualified) sits under the school caption.
        sCardHeaderIcon &= "<div style='margin-top:-15px;'>" & sCardHeader & "</div>"
        sCardHeaderIcon &= "</div>"

        ' Vitals column: height and weight, age, home, class and grades, each a header line
        ' followed by its value.
        sCardHeaderIcon &= "<div class='ui column' style='width:13%'>"
        sCardHeaderIcon &= "<div class ='ui tiny list' style='color:white'>"
        sCardHeaderIcon &= "<div class='item'>"
        sCardHeaderIcon &= "<div class='header' style='color:white'><i class='ruler white icon'></i>HEIGHT / WEIGHT</div>"
        ' GetDisplayHeight gives the formatted height, and weight is shown in pounds after a
        ' slash.
        sCardHeaderIcon &= objRecruit.GetDisplayHeight & " / " & objRecruit.Weight & " LBS"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='item'>"
        sCardHeaderIcon &= "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
        ' Age is written as stored, followed by YEARS OLD.
        sCardHeaderIcon &= objRecruit.Age & " YEARS OLD"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='item'>"
        sCardHeaderIcon &= "<div class='header' style='color:white'><i class='map marker alternate white icon'></i>FROM</div>"
        ' rHome is uppercased only here. An international recruit's line is just his GetHomeState
        ' value.
        sCardHeaderIcon &= UCase(rHome)
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='item'>"
        sCardHeaderIcon &= "<div class='header' style='color:white'><i class='school white icon'></i>CLASS</div>"
        ' rClass holds HIGH SCHOOL SR, JUCO SO or INTERNATIONAL. A domestic recruit of any other
        ' year reaches this line with nothing assigned.
        sCardHeaderIcon &= UCase(rClass)
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='item'>"
        sCardHeaderIcon &= "<div class='header' style='color:white'><i class='chalkboard teacher white icon'></i>GRADES</div>"
        ' rGPA may be an empty string, for an unscouted recruit before day 274, leaving the GRADES
        ' header with no value.
        sCardHeaderIcon &= rGPA
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"

        ' Star rating column, with the empty icon container below it.
        sCardHeaderIcon &= "<div class='ui column' style='width:11%'>"
        sCardHeaderIcon &= "<div style='margin-top:40px; color:white'>"
        sCardHeaderIcon &= "WSSN PROJECTION<br>"
        ' sRankColor holds the star markup built from twice the star count, drawn in white.
        sCardHeaderIcon &= sRankColor
        sCardHeaderIcon &= "</div>"
        ' #reccard_icons is left empty here; ShowRecruitCardItems fills it later with the
        ' interest, visit, offer and pipeline icons.
        sCardHeaderIcon &= "<div id='reccard_icons'>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"

        ' Five per-game statistics, each formatted to one decimal place, so 12.345 points shows as
        ' 12.3.
        sCardHeaderIcon &= "<div class='ui column' style='width:35%; margin-top:45px'>"
        sCardHeaderIcon &= "<div class='ui five column grid'>"
        sCardHeaderIcon &= "<div class='ui column'>"
        sCardHeaderIcon &= "<div class='ui small statistic'>"
        sCardHeaderIcon &= "<div class='value' style='color:#FFFFFF'>"
        sCardHeaderIcon &= Format(objRecruit.PPG, "0.0")
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='label' style='color:#F8F8F8'>"
        sCardHeaderIcon &= "Points<br />"
        sCardHeaderIcon &= "Per Game"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='ui column'>"
        sCardHeaderIcon &= "<div class='ui small statistic'>"
        sCardHeaderIcon &= "<div class='value' style='color:#FFFFFF'>"
        sCardHeaderIcon &= Format(objRecruit.APG, "0.0")
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='label' style='color:#F8F8F8'>"
        sCardHeaderIcon &= "Assists<br />"
        sCardHeaderIcon &= "Per Game"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='ui column'>"
        sCardHeaderIcon &= "<div class='ui small statistic'>"
        sCardHeaderIcon &= "<div class='value' style='color:#FFFFFF'>"
        sCardHeaderIcon &= Format(objRecruit.RPG, "0.0")
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='label' style='color:#F8F8F8'>"
        sCardHeaderIcon &= "Rebounds<br />"
        sCardHeaderIcon &= "Per Game"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='ui column'>"
        sCardHeaderIcon &= "<div class='ui small statistic'>"
        sCardHeaderIcon &= "<div class='value' style='color:#FFFFFF'>"
        sCardHeaderIcon &= Format(objRecruit.BPG, "0.0")
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='label' style='color:#F8F8F8'>"
        sCardHeaderIcon &= "Blocks<br />"
        sCardHeaderIcon &= "Per Game"
        sCardHeaderIcon &= "</div>"

        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='ui column'>"
        sCardHeaderIcon &= "<div class='ui small statistic'>"
        sCardHeaderIcon &= "<div class='value' style='color:#FFFFFF'>"
        sCardHeaderIcon &= Format(objRecruit.SPG, "0.0")
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "<div class='label' style='color:#F8F8F8'>"
        sCardHeaderIcon &= "Steals<br />"
        sCardHeaderIcon &= "Per Game"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"
        sCardHeaderIcon &= "</div>"

        ' Only the local reference is dropped; the recruit stays in RecruitList.
        objRecruit = Nothing

        ' Closes the outer gradient div opened at the start of the strip.
        sCardHeaderIcon &= "</div>"

        ' The whole strip replaces the header contents in one write, including a fresh empty
        ' #reccard_icons. Any icons written earlier are lost until ShowRecruitCardItems runs
        ' again.
        g_webUI.html("#recruitcardheader") = sCardHeaderIcon

    End Function


    ''' <summary>
    ''' Builds everything below the header for g_SelectedPID and returns a dictionary. 'cardorder'
    ''' is Y or N from UseCardOrder. Each grade key (ovr, def, ath, fgi, fgj, ft, scr, pas, hdl,
    ''' reb, blk, stl) carries a bar value of 0, or 4 to 99, and matches an rcprogress&lt;key&gt;
    ''' bar id written into the ratings area. Every path adds each key exactly once, and
    ''' Dictionary.Add throws on a repeated key. It ends by calling SetupActions, so the action
    ''' buttons and stored costs are refreshed on every run.
    ''' </summary>
    Public Function ShowRecruitCardItems()

        ' Starts empty because the unscouted branches add their placeholder with &= rather than
        ' assigning.
        Dim sHTML As String = ""
        Dim dtRC As New Dictionary(Of String, Object)
        ' Reused for three reads: every RecruitID in RecruitSkills, then this recruit's full row,
        ' then his notes.
        Dim lRC As New List(Of Dictionary(Of String, Object))
        ' Set when this team may see the recruit's interest. It is reset before the School
        ' Interests check, which uses a stricter rule.
        Dim blnExists As Boolean
        ' Number of scouting passes, and the divisor for every averaged skill column below.
        Dim iScouts As Integer
        Dim iSkill As Integer

        Dim recruitTeamID As Integer

        ' Parent control percent, passed as the eighth argument of vbUpdateRecCardPlayerInfo; it
        ' stays 0 on the unscouted path.
        Dim iX As Integer

        ' Slots 1 to 7 hold the seven priorities, first the parents' and then the recruit's; slot
        ' 0 is not used.
        Dim sSkill(7) As Integer
        ' A Double, so the interest ratio keeps its fraction; 45/90 is 0.5, which reads Warm, not
        ' 0.
        Dim iValue As Double
        Dim sStage As String
        ' y(1) holds the rank text and y(2) the change text for each ranking line; y(0) is not
        ' used.
        Dim y(2) As String
        ' Reused later for list membership, as noted where they are reset.
        Dim bIsWatched, bIsScouted As Boolean
        ' Region number from the home state, used as the RecruitReportList key for the 200-slot
        ' regional report.
        Dim r As Integer
        ' Date ceiling that interest is divided by for the Hot, Warm and Cool labels.
        Dim iMaxKnowledge As Integer
        Dim objRecruit As clsRecruit

        ' Alma mater text for the parent label: one school, or two joined with ' & ', with N/A for
        ' an empty slot.
        Dim sClass As String

        If League.CoachLoaded > 0 Then
            recruitTeamID = CoachList.Item(League.CoachLoaded).TeamID
        Else
            recruitTeamID = 0
        End If
        bHC = False
        bRecC = False

        ' The head coach is checked first; the assigned-coach check runs only when the user is not
        ' head coach.
        If recruitTeamID > 0 Then
            ' Coach slot 1 holds the head coach, which is compared with the user.
            If TeamList.Item(recruitTeamID).GetCoachID(1) = UserLoaded Then
                bHC = True
            Else
                ' GetAssignedCoach(1) gives a coach slot number. That slot's id is then fetched
                ' with GetCoachID and compared with the user.
                If TeamList.Item(recruitTeamID).GetCoachID(TeamList.Item(recruitTeamID).GetAssignedCoach(1)) = UserLoaded Then
                    bRecC = True
                End If
            End If
        End If

        ' UseCardOrder is passed back to the caller as the string Y or N, not as a Boolean.
        If UseCardOrder = True Then
            dtRC.Add("cardorder", "Y")
        Else
            dtRC.Add("cardorder", "N")
        End If

        ' Interest is judged against a ceiling that shrinks as the season goes on: 110 through day
        ' 281, 90 through 302, 70 through 316, 50 through 330, then 30. The same interest
        ' therefore reads hotter later in the season.
        If League.GameDate <= 281 Then
            iMaxKnowledge = 110
        Else
            If League.GameDate <= 302 Then
                iMaxKnowledge = 90
            Else
                If League.GameDate <= 316 Then
                    iMaxKnowledge = 70
                Else
                    If League.GameDate <= 330 Then
                        iMaxKnowledge = 50
                    Else
                        ' From day 331 the ceiling is 30, so interest 24 already reads Hot (24/30
                        ' = 0.8), while the same 24 read Cool (24/110) early in the season.
                        iMaxKnowledge = 30
                    End If
                End If
            End If
        End If

        ' get stats for recruit card
        bIsScouted = False

        ' A recruit counts as scouted here when the coach's own database has a RecruitSkills row
        ' for him. A successful text can also create that row.
        If League.CoachLoaded > 0 Then
            ' Only the RecruitID column is needed to test membership; every row is read and
            ' compared in memory.
            lRC = g_ownerDB(League.CoachLoaded).loadDataListSQL("SELECT RecruitID FROM RecruitSkills")
            For Each dtItem As Dictionary(Of String, Object) In lRC
                ' There is no early exit; a match in any row sets the flag.
                If dtItem("RecruitID") = g_SelectedPID Then
                    bIsScouted = True
                End If
            Next
        Else
            ' Without a loaded coach there is no owner database to read, so the recruit counts as
            ' unscouted and the placeholder path runs.
            bIsScouted = False
        End If

        If bIsScouted = True Then
            ' Loaded only in this branch and released at its end. The icon section below loads the
            ' recruit again for both paths.
            objRecruit = RecruitList(g_SelectedPID)

            ' Only row 0 is used; the bIsScouted check above is what guarantees a row exists for
            ' this recruit.
            lRC = g_ownerDB(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & g_SelectedPID)
            ' TimesScouted is the divisor for the averaged skill columns. Overall ignores it and
            ' uses the team's scouted credits instead.
            iScouts = lRC(0).Item("TimesScouted")

            ' TimesScouted guards the divisions below. When it is 0 the grades are hidden, but the
            ' parent and recruit info further down still shows from the same row.
            If iScouts > 0 Then
                ' First row of statistics: overall, defense and athleticism letters, each followed
                ' later by its progress bar.
                sHTML = "<div class='ui three tiny statistics'>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Overall"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Overall comes from the team's scouted credits, not from the averaged columns:
                ' 1200 or more is A+, and under 140 is F. Each grade maps to a bar value: 99 and
                ' 92 for the top two, then steps of 8 down to 4.
                If objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 1200 Then
                    ' Example: 800 credits fail the 1200, 1000 and 850 tests and stop at 750,
                    ' giving B+ and a bar of 76. GetScoutedCredits is called again for each test
                    ' with the same team id.
                    sHTML &= "A+"
                    dtRC.Add("ovr", 99)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 1000 Then
                    sHTML &= "A"
                    dtRC.Add("ovr", 92)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 850 Then
                    sHTML &= "A-"
                    dtRC.Add("ovr", 84)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 750 Then
                    sHTML &= "B+"
                    dtRC.Add("ovr", 76)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 630 Then
                    sHTML &= "B"
                    dtRC.Add("ovr", 68)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 500 Then
                    sHTML &= "B-"
                    dtRC.Add("ovr", 60)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 400 Then
                    sHTML &= "C+"
                    dtRC.Add("ovr", 52)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 300 Then
                    sHTML &= "C"
                    dtRC.Add("ovr", 44)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 260 Then
                    sHTML &= "C-"
                    dtRC.Add("ovr", 36)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 220 Then
                    sHTML &= "D+"
                    dtRC.Add("ovr", 28)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 180 Then
                    sHTML &= "D"
                    dtRC.Add("ovr", 20)
                ElseIf objRecruit.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 140 Then
                    sHTML &= "D-"
                    dtRC.Add("ovr", 12)
                Else
                    sHTML &= "F"
                    ' Any credit total below 140, including zero or a negative value, lands here.
                    dtRC.Add("ovr", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Defense"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Skill columns hold totals across scouting passes and are averaged here, with Int
                ' truncating. A Defense total of 211 over 3 passes gives 70, an A-.
                iSkill = Int(lRC(0).Item("Defense") / iScouts)

                ' The ladder runs from the top grade down and the first match wins, so exactly 85
                ' is A+ and 84 is A.
                If iSkill >= 85 Then
                    sHTML &= "A+"
                    dtRC.Add("def", 99)
                ElseIf iSkill >= 75 Then
                    sHTML &= "A"
                    dtRC.Add("def", 92)
                ElseIf iSkill >= 68 Then
                    sHTML &= "A-"
                    dtRC.Add("def", 84)
                ElseIf iSkill >= 64 Then
                    sHTML &= "B+"
                    dtRC.Add("def", 76)
                ElseIf iSkill >= 60 Then
                    sHTML &= "B"
                    dtRC.Add("def", 68)
                ElseIf iSkill >= 55 Then
                    sHTML &= "B-"
                    dtRC.Add("def", 60)
                ElseIf iSkill >= 50 Then
                    sHTML &= "C+"
                    dtRC.Add("def", 52)
                ElseIf iSkill >= 45 Then
                    sHTML &= "C"
                    dtRC.Add("def", 44)
                ElseIf iSkill >= 40 Then
                    sHTML &= "C-"
                    dtRC.Add("def", 36)
                ElseIf iSkill >= 35 Then
                    sHTML &= "D+"
                    dtRC.Add("def", 28)
                ElseIf iSkill >= 30 Then
                    sHTML &= "D"
                    dtRC.Add("def", 20)
                ElseIf iSkill >= 25 Then
                    sHTML &= "D-"
                    dtRC.Add("def", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("def", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Athleticism"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Athleticism and free throws share one scale, from 97 for A+ down to under 60 for
                ' F.
                iSkill = Int(lRC(0).Item("Athletic") / iScouts)
                ' Example: a total of 260 over 3 passes averages 86 after Int. That clears 84 but
                ' not 87, so the grade is B with a bar of 68.
                If iSkill >= 97 Then
                    sHTML &= "A+"
                    dtRC.Add("ath", 99)
                ElseIf iSkill >= 94 Then
                    sHTML &= "A"
                    dtRC.Add("ath", 92)
                ElseIf iSkill >= 90 Then
                    sHTML &= "A-"
                    dtRC.Add("ath", 84)
                ElseIf iSkill >= 87 Then
                    sHTML &= "B+"
                    dtRC.Add("ath", 76)
                ElseIf iSkill >= 84 Then
                    sHTML &= "B"
                    dtRC.Add("ath", 68)
                ElseIf iSkill >= 80 Then
                    sHTML &= "B-"
                    dtRC.Add("ath", 60)
                ElseIf iSkill >= 77 Then
                    sHTML &= "C+"
                    dtRC.Add("ath", 52)
                ElseIf iSkill >= 74 Then
                    sHTML &= "C"
                    dtRC.Add("ath", 44)
                ElseIf iSkill >= 70 Then
                    sHTML &= "C-"
                    dtRC.Add("ath", 36)
                ElseIf iSkill >= 67 Then
                    sHTML &= "D+"
                    dtRC.Add("ath", 28)
                ElseIf iSkill >= 64 Then
                    sHTML &= "D"
                    dtRC.Add("ath", 20)
                ElseIf iSkill >= 60 Then
                    sHTML &= "D-"
                    dtRC.Add("ath", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("ath", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                ' Three bars for the row above. Their ids are rcprogress plus the dictionary key,
                ' and the bar divs are written empty here; their values travel in the returned
                ' dictionary.
                sHTML &= "<div class='ui three column grid'>"
                sHTML &= "<div class='ui column' style='margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressovr'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressdef'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressath'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div><br>"
                sHTML &= "<div class='ui three tiny statistics'>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Inside Shooting"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                ' Each skill has its own cutoffs; inside shooting needs only 40 for A+.
                iSkill = Int(lRC(0).Item("InShooting") / iScouts)
                ' Example: an inside-shooting total of 50 over 2 passes averages 25, which passes
                ' 24 but not 27, so the grade is B with 68.
                If iSkill >= 40 Then
                    sHTML &= "A+"
                    dtRC.Add("fgi", 99)
                ElseIf iSkill >= 35 Then
                    sHTML &= "A"
                    dtRC.Add("fgi", 92)
                ElseIf iSkill >= 30 Then
                    sHTML &= "A-"
                    dtRC.Add("fgi", 84)
                ElseIf iSkill >= 27 Then
                    sHTML &= "B+"
                    dtRC.Add("fgi", 76)
                ElseIf iSkill >= 24 Then
                    sHTML &= "B"
                    dtRC.Add("fgi", 68)
                ElseIf iSkill >= 20 Then
                    sHTML &= "B-"
                    dtRC.Add("fgi", 60)
                ElseIf iSkill >= 18 Then
                    sHTML &= "C+"
                    dtRC.Add("fgi", 52)
                ElseIf iSkill >= 16 Then
                    sHTML &= "C"
                    dtRC.Add("fgi", 44)
                ElseIf iSkill >= 14 Then
                    sHTML &= "C-"
                    dtRC.Add("fgi", 36)
                ElseIf iSkill >= 11 Then
                    sHTML &= "D+"
                    dtRC.Add("fgi", 28)
                ElseIf iSkill >= 8 Then
                    sHTML &= "D"
                    dtRC.Add("fgi", 20)
                ElseIf iSkill >= 6 Then
                    sHTML &= "D-"
                    dtRC.Add("fgi", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("fgi", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Outside Shooting"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("OutShooting") / iScouts)
                ' Example: 100 over 3 passes averages 33 after truncation, which is B+ at the 32
                ' cutoff; a total of 102 averages 34 and reaches A-.
                If iSkill >= 40 Then
                    sHTML &= "A+"
                    dtRC.Add("fgj", 99)
                ElseIf iSkill >= 36 Then
                    sHTML &= "A"
                    dtRC.Add("fgj", 92)
                ElseIf iSkill >= 34 Then
                    sHTML &= "A-"
                    dtRC.Add("fgj", 84)
                ElseIf iSkill >= 32 Then
                    sHTML &= "B+"
                    dtRC.Add("fgj", 76)
                ElseIf iSkill >= 30 Then
                    sHTML &= "B"
                    dtRC.Add("fgj", 68)
                ElseIf iSkill >= 28 Then
                    sHTML &= "B-"
                    dtRC.Add("fgj", 60)
                ElseIf iSkill >= 26 Then
                    sHTML &= "C+"
                    dtRC.Add("fgj", 52)
                ElseIf iSkill >= 24 Then
                    sHTML &= "C"
                    dtRC.Add("fgj", 44)
                ElseIf iSkill >= 22 Then
                    sHTML &= "C-"
                    dtRC.Add("fgj", 36)
                ElseIf iSkill >= 19 Then
                    sHTML &= "D+"
                    dtRC.Add("fgj", 28)
                ElseIf iSkill >= 16 Then
                    sHTML &= "D"
                    dtRC.Add("fgj", 20)
                ElseIf iSkill >= 14 Then
                    sHTML &= "D-"
                    dtRC.Add("fgj", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("fgj", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Free Throws"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("FTShooting") / iScouts)
                ' Example: 250 over 3 passes averages 83, one short of 84, so the grade is B- with
                ' a bar of 60.
                If iSkill >= 97 Then
                    sHTML &= "A+"
                    dtRC.Add("ft", 99)
                ElseIf iSkill >= 94 Then
                    sHTML &= "A"
                    dtRC.Add("ft", 92)
                ElseIf iSkill >= 90 Then
                    sHTML &= "A-"
                    dtRC.Add("ft", 84)
                ElseIf iSkill >= 87 Then
                    sHTML &= "B+"
                    dtRC.Add("ft", 76)
                ElseIf iSkill >= 84 Then
                    sHTML &= "B"
                    dtRC.Add("ft", 68)
                ElseIf iSkill >= 80 Then
                    sHTML &= "B-"
                    dtRC.Add("ft", 60)
                ElseIf iSkill >= 77 Then
                    sHTML &= "C+"
                    dtRC.Add("ft", 52)
                ElseIf iSkill >= 74 Then
                    sHTML &= "C"
                    dtRC.Add("ft", 44)
                ElseIf iSkill >= 70 Then
                    sHTML &= "C-"
                    dtRC.Add("ft", 36)
                ElseIf iSkill >= 67 Then
                    sHTML &= "D+"
                    dtRC.Add("ft", 28)
                ElseIf iSkill >= 64 Then
                    sHTML &= "D"
                    dtRC.Add("ft", 20)
                ElseIf iSkill >= 60 Then
                    sHTML &= "D-"
                    dtRC.Add("ft", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("ft", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                ' Middle bars: inside shooting, outside shooting and free throws.
                sHTML &= "<div class='ui three column grid'>"
                sHTML &= "<div class='ui column' style='margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressfgi'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressfgj'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressft'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div><br>"
                sHTML &= "<div class='ui three tiny statistics'>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Scoring"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Scoring") / iScouts)
                ' Example: a scoring average of 35 clears 34 but not 37, so the grade is B with a
                ' bar of 68.
                If iSkill >= 50 Then
                    sHTML &= "A+"
                    dtRC.Add("scr", 99)
                ElseIf iSkill >= 45 Then
                    sHTML &= "A"
                    dtRC.Add("scr", 92)
                ElseIf iSkill >= 40 Then
                    sHTML &= "A-"
                    dtRC.Add("scr", 84)
                ElseIf iSkill >= 37 Then
                    sHTML &= "B+"
                    dtRC.Add("scr", 76)
                ElseIf iSkill >= 34 Then
                    sHTML &= "B"
                    dtRC.Add("scr", 68)
                ElseIf iSkill >= 30 Then
                    sHTML &= "B-"
                    dtRC.Add("scr", 60)
                ElseIf iSkill >= 27 Then
                    sHTML &= "C+"
                    dtRC.Add("scr", 52)
                ElseIf iSkill >= 24 Then
                    sHTML &= "C"
                    dtRC.Add("scr", 44)
                ElseIf iSkill >= 20 Then
                    sHTML &= "C-"
                    dtRC.Add("scr", 36)
                ElseIf iSkill >= 17 Then
                    sHTML &= "D+"
                    dtRC.Add("scr", 28)
                ElseIf iSkill >= 14 Then
                    sHTML &= "D"
                    dtRC.Add("scr", 20)
                ElseIf iSkill >= 10 Then
                    sHTML &= "D-"
                    dtRC.Add("scr", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("scr", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Passing"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Passing") / iScouts)
                ' From 45 down to 30 the passing bands are only two or three points wide, so a
                ' small change in the average moves the letter.
                If iSkill >= 45 Then
                    sHTML &= "A+"
                    dtRC.Add("pas", 99)
                ElseIf iSkill >= 42 Then
                    sHTML &= "A"
                    dtRC.Add("pas", 92)
                ElseIf iSkill >= 40 Then
                    sHTML &= "A-"
                    dtRC.Add("pas", 84)
                ElseIf iSkill >= 38 Then
                    sHTML &= "B+"
                    dtRC.Add("pas", 76)
                ElseIf iSkill >= 36 Then
                    sHTML &= "B"
                    dtRC.Add("pas", 68)
                ElseIf iSkill >= 34 Then
                    sHTML &= "B-"
                    dtRC.Add("pas", 60)
                ElseIf iSkill >= 32 Then
                    sHTML &= "C+"
                    dtRC.Add("pas", 52)
                ElseIf iSkill >= 30 Then
                    sHTML &= "C"
                    dtRC.Add("pas", 44)
                ElseIf iSkill >= 27 Then
                    sHTML &= "C-"
                    dtRC.Add("pas", 36)
                ElseIf iSkill >= 24 Then
                    sHTML &= "D+"
                    dtRC.Add("pas", 28)
                ElseIf iSkill >= 20 Then
                    sHTML &= "D"
                    dtRC.Add("pas", 20)
                ElseIf iSkill >= 18 Then
                    sHTML &= "D-"
                    dtRC.Add("pas", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("pas", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Ball Handling"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Handling") / iScouts)
                ' Example: 140 over 2 passes averages 70, which misses 71 and lands on B with 68.
                If iSkill >= 85 Then
                    sHTML &= "A+"
                    dtRC.Add("hdl", 99)
                ElseIf iSkill >= 80 Then
                    sHTML &= "A"
                    dtRC.Add("hdl", 92)
                ElseIf iSkill >= 75 Then
                    sHTML &= "A-"
                    dtRC.Add("hdl", 84)
                ElseIf iSkill >= 71 Then
                    sHTML &= "B+"
                    dtRC.Add("hdl", 76)
                ElseIf iSkill >= 68 Then
                    sHTML &= "B"
                    dtRC.Add("hdl", 68)
                ElseIf iSkill >= 65 Then
                    sHTML &= "B-"
                    dtRC.Add("hdl", 60)
                ElseIf iSkill >= 60 Then
                    sHTML &= "C+"
                    dtRC.Add("hdl", 52)
                ElseIf iSkill >= 55 Then
                    sHTML &= "C"
                    dtRC.Add("hdl", 44)
                ElseIf iSkill >= 50 Then
                    sHTML &= "C-"
                    dtRC.Add("hdl", 36)
                ElseIf iSkill >= 47 Then
                    sHTML &= "D+"
                    dtRC.Add("hdl", 28)
                ElseIf iSkill >= 44 Then
                    sHTML &= "D"
                    dtRC.Add("hdl", 20)
                ElseIf iSkill >= 40 Then
                    sHTML &= "D-"
                    dtRC.Add("hdl", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("hdl", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                ' Bars for scoring, passing and ball handling.
                sHTML &= "<div class='ui three column grid'>"
                sHTML &= "<div class='ui column' style='margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressscr'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogresspas'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogresshdl'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div><br>"
                sHTML &= "<div class='ui three tiny statistics'>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Rebounding"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Rebounding") / iScouts)
                ' Rebounding A- and B+ are one point apart: an average of 45 is A-, 44 is B+.
                If iSkill >= 50 Then
                    sHTML &= "A+"
                    dtRC.Add("reb", 99)
                ElseIf iSkill >= 47 Then
                    sHTML &= "A"
                    dtRC.Add("reb", 92)
                ElseIf iSkill >= 45 Then
                    sHTML &= "A-"
                    dtRC.Add("reb", 84)
                ElseIf iSkill >= 44 Then
                    sHTML &= "B+"
                    dtRC.Add("reb", 76)
                ElseIf iSkill >= 42 Then
                    sHTML &= "B"
                    dtRC.Add("reb", 68)
                ElseIf iSkill >= 40 Then
                    sHTML &= "B-"
                    dtRC.Add("reb", 60)
                ElseIf iSkill >= 38 Then
                    sHTML &= "C+"
                    dtRC.Add("reb", 52)
                ElseIf iSkill >= 36 Then
                    sHTML &= "C"
                    dtRC.Add("reb", 44)
                ElseIf iSkill >= 34 Then
                    sHTML &= "C-"
                    dtRC.Add("reb", 36)
                ElseIf iSkill >= 32 Then
                    sHTML &= "D+"
                    dtRC.Add("reb", 28)
                ElseIf iSkill >= 30 Then
                    sHTML &= "D"
                    dtRC.Add("reb", 20)
                ElseIf iSkill >= 28 Then
                    sHTML &= "D-"
                    dtRC.Add("reb", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("reb", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Shot Blocking"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Blocking") / iScouts)
                ' Example: a blocking average of 48 clears 47 but not 50, so the grade is B+ with
                ' a bar of 76.
                If iSkill >= 60 Then
                    sHTML &= "A+"
                    dtRC.Add("blk", 99)
                ElseIf iSkill >= 55 Then
                    sHTML &= "A"
                    dtRC.Add("blk", 92)
                ElseIf iSkill >= 50 Then
                    sHTML &= "A-"
                    dtRC.Add("blk", 84)
                ElseIf iSkill >= 47 Then
                    sHTML &= "B+"
                    dtRC.Add("blk", 76)
                ElseIf iSkill >= 43 Then
                    sHTML &= "B"
                    dtRC.Add("blk", 68)
                ElseIf iSkill >= 40 Then
                    sHTML &= "B-"
                    dtRC.Add("blk", 60)
                ElseIf iSkill >= 38 Then
                    sHTML &= "C+"
                    dtRC.Add("blk", 52)
                ElseIf iSkill >= 36 Then
                    sHTML &= "C"
                    dtRC.Add("blk", 44)
                ElseIf iSkill >= 34 Then
                    sHTML &= "C-"
                    dtRC.Add("blk", 36)
                ElseIf iSkill >= 31 Then
                    sHTML &= "D+"
                    dtRC.Add("blk", 28)
                ElseIf iSkill >= 28 Then
                    sHTML &= "D"
                    dtRC.Add("blk", 20)
                ElseIf iSkill >= 25 Then
                    sHTML &= "D-"
                    dtRC.Add("blk", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("blk", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='statistic'>"
                sHTML &= "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
                sHTML &= "Stealing"
                sHTML &= "</div>"
                sHTML &= "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
                iSkill = Int(lRC(0).Item("Stealing") / iScouts)
                ' Example: a stealing average of 56 clears 55 but not 58, so the grade is A- with
                ' a bar of 84.
                If iSkill >= 65 Then
                    sHTML &= "A+"
                    dtRC.Add("stl", 99)
                ElseIf iSkill >= 58 Then
                    sHTML &= "A"
                    dtRC.Add("stl", 92)
                ElseIf iSkill >= 55 Then
                    sHTML &= "A-"
                    dtRC.Add("stl", 84)
                ElseIf iSkill >= 51 Then
                    sHTML &= "B+"
                    dtRC.Add("stl", 76)
                ElseIf iSkill >= 48 Then
                    sHTML &= "B"
                    dtRC.Add("stl", 68)
                ElseIf iSkill >= 45 Then
                    sHTML &= "B-"
                    dtRC.Add("stl", 60)
                ElseIf iSkill >= 41 Then
                    sHTML &= "C+"
                    dtRC.Add("stl", 52)
                ElseIf iSkill >= 37 Then
                    sHTML &= "C"
                    dtRC.Add("stl", 44)
                ElseIf iSkill >= 34 Then
                    sHTML &= "C-"
                    dtRC.Add("stl", 36)
                ElseIf iSkill >= 31 Then
                    sHTML &= "D+"
                    dtRC.Add("stl", 28)
                ElseIf iSkill >= 28 Then
                    sHTML &= "D"
                    dtRC.Add("stl", 20)
                ElseIf iSkill >= 25 Then
                    sHTML &= "D-"
                    dtRC.Add("stl", 12)
                Else
                    sHTML &= "F"
                    dtRC.Add("stl", 4)
                End If
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                ' Last three bars: rebounding, blocking and stealing.
                sHTML &= "<div class='ui three column grid'>"
                sHTML &= "<div class='ui column' style='margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressreb'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressblk'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='rcprogressstl'>"
                sHTML &= "<div class='bar'></div>"
                sHTML &= "</div>"
                sHTML &= "</div>"
                sHTML &= "</div><br>"
            Else
                ' No scouting passes yet: every grade key is still added, as 0, so the returned
                ' dictionary always has the same keys.
                sHTML &= "<i>Ratings Not Scouted</i>"
                dtRC.Add("ovr", 0)
                dtRC.Add("def", 0)
                dtRC.Add("ath", 0)
                dtRC.Add("fgi", 0)
                dtRC.Add("fgj", 0)
                dtRC.Add("ft", 0)
                dtRC.Add("scr", 0)
                dtRC.Add("pas", 0)
                dtRC.Add("hdl", 0)
                dtRC.Add("reb", 0)
                dtRC.Add("blk", 0)
                dtRC.Add("stl", 0)
            End If

            ' Written now because sHTML is reassigned for the parent panel next.
            g_webUI.html("#reccard_ratingsarea") = sHTML

            ' Slots 1 to 7 follow the same order as the text pitches and GetPlayerWants:
            ' academics, team prestige, discipline, playing time, location, conference prestige,
            ' facilities.
            For i As Integer = 1 To 7
                sSkill(i) = 0
            Next

            ' The _PAR columns hold the parents' side of the same seven priorities.
            sSkill(1) = lRC(0).Item("Academics_PAR")
            ' Each _PAR column is copied into the slot with the same position as its non-PAR twin,
            ' so both panels line up bar for bar.
            sSkill(2) = lRC(0).Item("TeamPrestige_PAR")
            sSkill(3) = lRC(0).Item("Discipline_PAR")
            sSkill(4) = lRC(0).Item("PlayingTime_PAR")
            sSkill(5) = lRC(0).Item("Location_PAR")
            sSkill(6) = lRC(0).Item("ConfPrestige_PAR")
            sSkill(7) = lRC(0).Item("Facilities_PAR")

            For i As Integer = 1 To 7
                ' Stored values are scaled by ten for the progress bars, so a 7 becomes 70. A 0
                ' means nothing has been learned yet, and the bar is drawn disabled.
                sSkill(i) *= 10
            Next

            ' sHTML is reassigned here, so the parent panel starts from scratch after the ratings
            ' were written out.
            sHTML = "<h3 style='margin-top:0'>Parent Info</h3>"
            sHTML &= "<div class='ui divider'></div>"

            ' Each bar is drawn disabled when its scaled value is 0 or below. The element id is
            ' the same in both forms, so the script call below can reach it either way.
            If sSkill(1) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_academics'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_academics'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Academics</div>"
            sHTML &= "</div>"

            ' Same rule for school prestige, slot 2.
            If sSkill(2) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_schoolprestige'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_schoolprestige'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>School Prestige</div>"
            sHTML &= "</div>"

            ' Coach discipline, slot 3.
            If sSkill(3) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_discipline'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_discipline'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Coach Discipline</div>"
            sHTML &= "</div>"

            ' Playing time, slot 4.
            If sSkill(4) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_playingtime'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_playingtime'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Playing Time</div>"
            sHTML &= "</div>"

            ' Location, slot 5.
            If sSkill(5) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_location'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_location'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Location</div>"
            sHTML &= "</div>"

            ' Conference prestige, slot 6.
            If sSkill(6) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_confprestige'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_confprestige'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Conference Prestige</div>"
            sHTML &= "</div>"

            ' Facilities, slot 7, the last parent bar.
            If sSkill(7) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_facilities'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_facilities'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Facilities</div>"
            sHTML &= "</div>"

            ' Alma maters show only after the family question has been answered by text, which
            ' sets PARInfoUnlocked.
            If lRC(0).Item("PARInfoUnlocked") = True Then
                ' With one parent, only the first school is named. With two, both slots are joined
                ' with ' & ', and an empty slot shows as N/A.
                If objRecruit.NumParents = 1 Then
                    ' A school slot above 0 is a team id whose school name is shown; 0 shows as
                    ' N/A.
                    If objRecruit.GetParentsSchools(1) > 0 Then
                        sClass = TeamList.Item(objRecruit.GetParentsSchools(1)).GetSchoolName
                    Else
                        sClass = "N/A"
                    End If
                Else
                    ' Any NumParents other than 1, including 0, takes this two-slot branch and
                    ' names both slots.
                    If objRecruit.GetParentsSchools(1) > 0 Then
                        sClass = TeamList.Item(objRecruit.GetParentsSchools(1)).GetSchoolName
                    Else
                        sClass = "N/A"
                    End If
                    If objRecruit.GetParentsSchools(2) > 0 Then
                        sClass &= " & " & TeamList.Item(objRecruit.GetParentsSchools(2)).GetSchoolName
                    Else
                        sClass &= " & N/A"
                    End If
                End If

                ' The same parent count picks the singular or plural wording of the label.
                If objRecruit.NumParents = 1 Then
                    sHTML &= "<div class='ui inverted basic label'>"
                    sHTML &= "Parent Alma Mater : " & sClass
                Else
                    sHTML &= "<div class='ui inverted basic label'>"
                    sHTML &= "Parents Alma Maters : " & sClass
                End If


                ' Closes the label div opened in either branch above.
                sHTML &= "</div>"

            End If

            ' Written before the script call below, so the seven reccard_p_ bars already exist in
            ' the page when it runs.
            g_webUI.html("#reccard_parinfo") = sHTML

            ' The JavaScript call receives the scaled values in the same seven-slot order as the
            ' bars above.
            g_webUI.executeJavaScript("vbUpdateRecCardParentInfo(" & sSkill(1) & "," & sSkill(2) & "," & sSkill(3) & "," & sSkill(4) & "," & sSkill(5) & "," & sSkill(6) & "," & sSkill(7) & ")")

            For i As Integer = 1 To 7
                sSkill(i) = 0
            Next

            ' These are the columns that the school pitches in loadRCResponse write, so each
            ' answered pitch fills one of the bars here.
            sSkill(1) = lRC(0).Item("Academics")
            sSkill(2) = lRC(0).Item("TeamPrestige")
            sSkill(3) = lRC(0).Item("Discipline")
            sSkill(4) = lRC(0).Item("PlayingTime")
            sSkill(5) = lRC(0).Item("Location")
            sSkill(6) = lRC(0).Item("ConfPrestige")
            sSkill(7) = lRC(0).Item("Facilities")

            For i As Integer = 1 To 7
                sSkill(i) *= 10
            Next

            ' Recruit panel, reassigned from scratch like the parent panel.
            sHTML = "<h3 style='margin-top:0'>Recruit Info</h3>"
            sHTML &= "<div class='ui divider'></div>"

            If sSkill(1) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_academics'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_academics'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Academics</div>"
            sHTML &= "</div>"

            If sSkill(2) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_schoolprestige'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_schoolprestige'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>School Prestige</div>"
            sHTML &= "</div>"

            If sSkill(3) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_discipline'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_discipline'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Coach Discipline</div>"
            sHTML &= "</div>"

            If sSkill(4) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_playingtime'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_playingtime'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Playing Time</div>"
            sHTML &= "</div>"

            If sSkill(5) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_location'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_location'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Location</div>"
            sHTML &= "</div>"

            If sSkill(6) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_confprestige'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_confprestige'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Conference Prestige</div>"
            sHTML &= "</div>"

            If sSkill(7) > 0 Then
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_r_facilities'>"
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_r_facilities'>"
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Facilities</div>"
            sHTML &= "</div>"

            ' Parent control is the share of family chats in which the recruit had strong parent
            ' influence. 2 of 5 contacts gives 40. TimesContacted 0 leaves the bar disabled and
            ' avoids the division.
            If lRC(0).Item("TimesContacted") > 0 Then
                ' The bar is enabled once at least one family answer has been recorded.
                sHTML &= "<div class='ui small indicating progress' style='background-color:#232525' id='reccard_p_control'>"
                ' Int truncates the percent, so 1 of 3 contacts gives 33, not 33.3.
                iX = Int((lRC(0).Item("PARControl") / lRC(0).Item("TimesContacted")) * 100)
            Else
                sHTML &= "<div class='ui small indicating disabled progress' style='background-color:#232525' id='reccard_p_control'>"
                iX = 0
            End If
            sHTML &= "<div class='bar'></div>"
            sHTML &= "<div class='label' style='color:#D5D6D7'>Parent Control</div>"
            sHTML &= "</div>"

            ' Written before vbUpdateRecCardPlayerInfo, for the same reason as the parent panel.
            g_webUI.html("#reccard_recinfo") = sHTML

            ' Seven scaled priorities, then the parent control percent as the eighth value.
            g_webUI.executeJavaScript("vbUpdateRecCardPlayerInfo(" & sSkill(1) & "," & sSkill(2) & "," & sSkill(3) & "," & sSkill(4) & "," & sSkill(5) & "," & sSkill(6) & "," & sSkill(7) & "," & iX & ")")
            objRecruit = Nothing
        Else
            ' Unscouted path: zero grades, and placeholder text for both info panels.
            sHTML &= "<i>Ratings Not Scouted</i>"
            dtRC.Add("ovr", 0)
            dtRC.Add("def", 0)
            dtRC.Add("ath", 0)
            dtRC.Add("fgi", 0)
            dtRC.Add("fgj", 0)
            dtRC.Add("ft", 0)
            dtRC.Add("scr", 0)
            dtRC.Add("pas", 0)
            dtRC.Add("hdl", 0)
            dtRC.Add("reb", 0)
            dtRC.Add("blk", 0)
            dtRC.Add("stl", 0)

            ' All three areas are filled on this path too, so none of them keeps content from the
            ' previously shown recruit.
            g_webUI.html("#reccard_ratingsarea") = sHTML

            sHTML = "<h3 style='margin-top:0'>Parent Info</h3>"
            sHTML &= "<div class='ui divider'></div>"
            sHTML &= "<i>No Information Available</i>"

            g_webUI.html("#reccard_parinfo") = sHTML

            sHTML = "<h3 style='margin-top:0'>Recruit Info</h3>"
            sHTML &= "<div class='ui divider'></div>"
            sHTML &= "<i>No Information Available</i>"

            g_webUI.html("#reccard_recinfo") = sHTML


        End If
        ' get recruit icons in card
        objRecruit = RecruitList(g_SelectedPID)
        ' The region number from the home state picks the regional report list used for the
        ' interest checks below.
        r = GetRegionByGroup(objRecruit.GetHomeState)

        ' Recomputed with the same rule as at the start of the method; the value does not change
        ' between the two.
        If League.CoachLoaded > 0 Then
            recruitTeamID = CoachList.Item(League.CoachLoaded).TeamID
        Else
            recruitTeamID = 0
        End If
        ' Stays False unless one of the checks below finds points spent or a report entry.
        blnExists = False

        ' Icon strip: interest, visit, offer and pipeline, in that order, each as one grid column.
        sHTML = "<br><p style='color:white'>RECRUIT ITEMS</p>"
        sHTML &= "<div class='ui four column grid' style='margin-top:-25px'>"

        If recruitTeamID > 0 Then

            ' Interest is known once the team has spent points on the recruit. It is also known
            ' when he appears in his regional report (200 slots), or, by country, in report 7 for
            ' country 1 or report 6 otherwise (150 slots each).
            If objRecruit.GetPointsSpent(recruitTeamID) > 0 Then
                ' Points spent alone are enough here, and the report scans are skipped.
                blnExists = True
            Else
                ' Regional report r has 200 slots and is scanned without an early exit.
                For j As Integer = 1 To 200
                    If RecruitReportList.Item(r).GetPlayer(j) = objRecruit.RecruitID Then
                        blnExists = True
                    End If
                Next

                ' Country 1 recruits are also looked for in report 7; all others in report 6.
                If objRecruit.Country = 1 Then
                    For j As Integer = 1 To 150
                        If RecruitReportList.Item(7).GetPlayer(j) = objRecruit.RecruitID Then
                            blnExists = True
                        End If
                    Next
                Else
                    For j As Integer = 1 To 150
                        If RecruitReportList.Item(6).GetPlayer(j) = objRecruit.RecruitID Then
                            blnExists = True
                        End If
                    Next
                End If
            End If

            If blnExists = True Then
                ' Interest above 0 lights the thumbs-up.
                If objRecruit.GetInterest(recruitTeamID) > 0 Then
                    sHTML &= "<div class='ui column' data-tooltip='Has Interest' data-position='top right'><i class='thumbs up large icon' style='color:white'></i></div>"
                Else
                    ' The same disabled icon as the unknown case; only the tooltip tells 'No
                    ' Interest' from 'Unknown Interest'.
                    sHTML &= "<div class='ui column' data-tooltip='No Interest' data-position='top right'><i class='thumbs up disabled large icon'></i></div>"
                End If
            Else
                sHTML &= "<div class='ui column' data-tooltip='Unknown Interest' data-position='top right'><i class='thumbs up disabled large icon'></i></div>"
            End If

            ' The visit and offer icons show whether or not interest is known to this team.
            If objRecruit.GetVisited(recruitTeamID) = True Then
                sHTML &= "<div class='ui column' data-tooltip='Has Visited School' data-position='top right'><i class='school large icon' style='color:white'></i></div>"
            Else
                sHTML &= "<div class='ui column' data-tooltip='No School Visit' data-position='top right'><i class='school disabled large icon'></i></div>"
            End If

            If objRecruit.GetScholarshipOffer(recruitTeamID) = True Then
                sHTML &= "<div class='ui column' data-tooltip='Offered Scholarship' data-position='top right'><i class='graduation cap large icon' style='color:white'></i></div>"
            Else
                sHTML &= "<div class='ui column' data-tooltip='No Scholarship Offer' data-position='top right'><i class='graduation cap disabled large icon'></i></div>"
            End If

            ' GetStateNumber gives 0 for a home state it has no number for, and that always reads
            ' as not a pipeline. A pipeline value of 10 or more lights the icon.
            If GetStateNumber(objRecruit.GetHomeState) > 0 Then
                ' Reached only with a loaded coach, since recruitTeamID is above 0 only when
                ' CoachLoaded is. Example: a pipeline value of 12 for the state lights the icon,
                ' while 9 leaves it disabled.
                If CoachList.Item(League.CoachLoaded).GetPipeline(GetStateNumber(objRecruit.GetHomeState)) >= 10 Then
                    sHTML &= "<div class='ui column' data-tooltip='Coach Pipeline State' data-position='top right'><i class='route large icon' style='color:white'></i></div>"
                Else
                    sHTML &= "<div class='ui column' data-tooltip='Not Pipeline State' data-position='top right'><i class='route disabled large icon'></i></div>"
                End If
            Else
                sHTML &= "<div class='ui column' data-tooltip='Not Pipeline State' data-position='top right'><i class='route disabled large icon'></i></div>"
            End If
        Else
            ' With no team, four disabled icons are written with no tooltips.
            sHTML &= "<div class='ui column'><i class='thumbs up disabled large icon'></i></div>"
            sHTML &= "<div class='ui column'><i class='school disabled large icon'></i></div>"
            sHTML &= "<div class='ui column'><i class='graduation cap disabled large icon'></i></div>"
            sHTML &= "<div class='ui column'><i class='route disabled large icon'></i></div>"
        End If

        sHTML &= "</div>"

        ' #reccard_icons is created by ShowRecruitCard, so the header must already be in place for
        ' this write to land.
        g_webUI.html("#reccard_icons") = sHTML

        ' get player interest last
        sHTML = "<h3 style='margin-top:0px'>School Interests</h3>"
        sHTML &= "<div class='ui divider'></div>"

        ' Here any of the three report lists makes the full school list visible, whatever the
        ' country.
        If recruitTeamID > 0 Then
            ' Reset here because points spent, which counted for the icons, do not count for the
            ' full school list.
            blnExists = False
            For j As Integer = 1 To 200
                If RecruitReportList.Item(r).GetPlayer(j) = objRecruit.RecruitID Then
                    blnExists = True
                End If
            Next

            For j As Integer = 1 To 150
                If RecruitReportList.Item(7).GetPlayer(j) = objRecruit.RecruitID Then
                    blnExists = True
                End If
            Next

            For j As Integer = 1 To 150
                If RecruitReportList.Item(6).GetPlayer(j) = objRecruit.RecruitID Then
                    blnExists = True
                End If
            Next

            If blnExists = True Then
                ' Header row with four fixed-width columns; the list body below scrolls within 240
                ' pixels.
                sHTML &= "<div class='ui four column grid' style='margin-top:-12px'><div class='ui column' style='width:290px'><h5>SCHOOL</h5></div><div class='ui column' style='width:140px'><center><h5>INTEREST</h5></center></div><div class='ui column' style='width:140px'><center><h5>VISITED</h5></center></div><div class='ui column' style='width:140px'><center><h5>OFFER</h5></center></div></div>"
                sHTML &= "<div class='ui four column grid' style='margin-top:-8px; height:240px; overflow-y:scroll'>"
                ' Up to ten schools in the recruit's own order; a slot holding 0 renders blank
                ' columns.
                For i As Integer = 1 To 10
                    ' A top-list slot above 0 is a team id; its heat, visit and offer are all
                    ' shown.
                    If objRecruit.GetPlayerTop(i) > 0 Then
                        ' Heat is interest divided by the date ceiling set earlier: 0.8 or more is
                        ' Hot, 0.5 or more is Warm, anything lower is Cool. Interest 60 reads Warm
                        ' on day 290 (60/90) but Hot on day 320 (60/50).
                        iValue = objRecruit.GetInterest(objRecruit.GetPlayerTop(i)) / iMaxKnowledge
                        ' Example: interest 72 on day 250 gives 72/110, about 0.65, which is Warm.
                        If iValue >= 0.8 Then
                            sStage = "<a class='ui orange horizontal tiny label'>Hot</a>"
                        Else
                            If iValue >= 0.5 Then
                                sStage = "<a class='ui yellow horizontal tiny label'>Warm</a>"
                            Else
                                sStage = "<a class='ui blue horizontal tiny label'>Cool</a>"
                            End If
                        End If
                        ' Logo at 15 pixels and the school name of the listed team.
                        sHTML &= "<div class='ui column' style='margin-top:-10px; width:290px'><image src='disk://graphics/logos/" & TeamList.Item(objRecruit.GetPlayerTop(i)).GetLogoPath & "' height='15px' width='15px'>&nbsp;&nbsp;" & TeamList.Item(objRecruit.GetPlayerTop(i)).GetSchoolName & "</div>"
                        sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center>" & sStage & "</center></div>"
                        ' Visit and offer marks are shown for every listed team in this branch,
                        ' not just this one.
                        If objRecruit.GetVisited(objRecruit.GetPlayerTop(i)) = True Then
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center><i class='white school icon'></i></center></div>"
                        Else
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'></div>"
                        End If
                        If objRecruit.GetScholarshipOffer(objRecruit.GetPlayerTop(i)) = True Then
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center><i class='white graduation cap icon'></i></center></div>"
                        Else
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'></div>"
                        End If
                    Else
                        sHTML &= "<div class='ui column'></div><div class='ui column'></div><div class='ui column'></div><div class='ui column'></div><div class='ui column'></div>"
                    End If
                Next
                sHTML &= "</div>"
            Else
                ' Not in any report, but points spent: only this team's own row shows its heat.
                ' Other listed schools appear as Unknown Team.
                If objRecruit.GetPointsSpent(recruitTeamID) > 0 Then
                    ' Same header as the full list, so the two branches look alike at the top.
                    sHTML &= "<div class='ui four column grid' style='margin-top:-12px'><div class='ui column' style='width:290px'><h5>SCHOOL</h5></div><div class='ui column' style='width:140px'><center><h5>INTEREST</h5></center></div><div class='ui column' style='width:140px'><center><h5>VISITED</h5></center></div><div class='ui column' style='width:140px'><center><h5>OFFER</h5></center></div></div>"
                    sHTML &= "<div class='ui four column grid' style='margin-top:-8px; height:240px; overflow-y:scroll'>"
                    For i As Integer = 1 To 10
                        ' Only the slot holding this team gets its heat, visit and offer.
                        If objRecruit.GetPlayerTop(i) = recruitTeamID Then
                            iValue = objRecruit.GetInterest(objRecruit.GetPlayerTop(i)) / iMaxKnowledge
                            If iValue >= 0.8 Then
                                sStage = "<a class='ui orange horizontal tiny label'>Hot</a>"
                            Else
                                If iValue >= 0.5 Then
                                    sStage = "<a class='ui yellow horizontal tiny label'>Warm</a>"
                                Else
                                    sStage = "<a class='ui blue horizontal tiny label'>Cool</a>"
                                End If
                            End If
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:290px'><image src='disk://graphics/logos/" & TeamList.Item(objRecruit.GetPlayerTop(i)).GetLogoPath & "' height='15px' width='15px'>&nbsp;&nbsp;" & TeamList.Item(objRecruit.GetPlayerTop(i)).GetSchoolName & "</div>"
                            sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center>" & sStage & "</center></div>"
                            If objRecruit.GetVisited(objRecruit.GetPlayerTop(i)) = True Then
                                sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center><i class='white school icon'></i></center></div>"
                            Else
                                sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'></div>"
                            End If
                            If objRecruit.GetScholarshipOffer(objRecruit.GetPlayerTop(i)) = True Then
                                sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'><center><i class='white graduation cap icon'></i></center></div>"
                            Else
                                sHTML &= "<div class='ui column' style='margin-top:-10px; width:140px'></div>"
                            End If
                        Else
                            If objRecruit.GetPlayerTop(i) > 0 Then
                                ' Other schools appear only as Unknown Team, with no heat, visit
                                ' or offer.
                                sHTML &= "<div class='ui column'>Unknown Team</div><div class='ui column'></div><div class='ui column'></div><div class='ui column'></div>"
                            Else
                                sHTML &= "<div class='ui column'></div><div class='ui column'></div><div class='ui column'></div><div class='ui column'></div>"
                            End If
                        End If
                    Next
                    sHTML &= "</div>"
                Else
                    sHTML &= "<div class='ui four column grid' style='margin-top:-12px'><div class='ui column' style='width:290px'><h5>SCHOOL</h5></div><div class='ui column' style='width:140px'><center><h5>INTEREST</h5></center></div><div class='ui column' style='width:140px'><center><h5>VISITED</h5></center></div><div class='ui column' style='width:140px'><center><h5>OFFER</h5></center></div></div>"
                    ' No report entry and no points spent: a single placeholder line under the
                    ' header.
                    sHTML &= "<div class='ui column'>No Data Currently</div><div class='ui column'></div><div class='ui column'></div><div class='ui column'></div>"
                    sHTML &= "</div>"
                End If
            End If
        End If

        ' With no team loaded, only the heading and divider are written to this area.
        g_webUI.html("#reccard_schoolinterestarea") = sHTML

        ' get recruit rankings
        sHTML = "<h4 style='color:#e6b219; margin-top:-10px'>WSSN RANKINGS</h4>"
        sHTML &= "<div class='ui list'>"
        ' WSSN ranks 1 to 4 are national overall, national position, regional overall and regional
        ' position. A smaller number is better, so a falling number is shown as a green gain.
        For i As Integer = 1 To 4
            ' y is a String array, so the Integer rank is stored as text for the line below.
            If objRecruit.GetWSSNRank(i) > 0 Then
                y(1) = objRecruit.GetWSSNRank(i)
            Else
                y(1) = "NR"
            End If
            If objRecruit.GetWSSNRankLast(i) > 0 Then
                ' Example: last 120, now 95 gives a green +25.
                If objRecruit.GetWSSNRank(i) < objRecruit.GetWSSNRankLast(i) Then
                    y(2) = "(<font color='green'>+" & objRecruit.GetWSSNRankLast(i) - objRecruit.GetWSSNRank(i) & "</font>)"
                Else
                    If objRecruit.GetWSSNRank(i) > objRecruit.GetWSSNRankLast(i) Then
                        ' Example: last 95, now 120 gives a red -25.
                        y(2) = "(<font color='red'>-" & objRecruit.GetWSSNRank(i) - objRecruit.GetWSSNRankLast(i) & "</font>)"
                    Else
                        ' An unchanged rank shows (NC) in brackets.
                        y(2) = "(NC)"
                    End If
                End If
            Else
                ' Previously unranked and now ranked: the gain is measured from 1801.
                If objRecruit.GetWSSNRank(i) > 0 Then
                    ' With no previous rank, the gain is measured from 1801, just past rank 1800.
                    ' A new rank of 1750 shows +51.
                    y(2) = "(<font color='green'>+" & 1801 - objRecruit.GetWSSNRank(i) & "</font>)"
                Else
                    ' Unranked both times: NC without brackets.
                    y(2) = "NC"
                End If
            End If
            sHTML &= "<div class='item'>"
            If i = 1 Then
                ' Slots 1 and 2 get gold labels with white text; slots 3 and 4 get dark labels
                ' with gold text.
                sHTML &= "<div class='ui horizontal  label' style='background-color:#e6b219; color:white'>National - Overall</div>"
            Else
                If i = 2 Then
                    sHTML &= "<div class='ui horizontal  label' style='background-color:#e6b219; color:white'>National - Position</div>"
                Else
                    If i = 3 Then
                        sHTML &= "<div class='ui horizontal  label' style='background-color:#333333; color:#e6b219'>Regional - Overall</div>"
                    Else
                        If i = 4 Then
                            sHTML &= "<div class='ui horizontal  label' style='background-color:#333333; color:#e6b219'>Regional - Position</div>"
                        End If
                    End If
                End If
            End If
            ' Each line reads '#', the rank text and the change, e.g. '#95 (+25)'.
            sHTML &= "#" & y(1) & " " & y(2)
            sHTML &= "</div>"
        Next

        sHTML &= "</div>"

        g_webUI.html("#reccard_wssnrankarea") = sHTML

        ' The heading is written whether or not a team is loaded; only the list depends on it.
        sHTML = "<h4 style='color:#FF5F00'>NXT HOOPS RANKINGS</h4>"

        ' NXT Hoops rankings only show when a team is loaded.
        If recruitTeamID > 0 Then
            sHTML &= "<div class='ui list'>"
            For i As Integer = 1 To 2
                ' GetNationalRank(1) and (2) are the overall and position lines of this list.
                If objRecruit.GetNationalRank(i) > 0 Then
                    y(1) = objRecruit.GetNationalRank(i)
                Else
                    y(1) = "NR"
                End If

                ' NXT ranks use 151 as the off-list baseline, one past a 150 list. A recruit
                ' falling off from 140 shows -11, and one newly ranked at 120 shows +31.
                If objRecruit.GetNationalRankLast(i) > 0 Then
                    ' A current rank of 0 alongside a previous rank means the recruit left the
                    ' list.
                    If objRecruit.GetNationalRank(i) > 0 Then
                        If objRecruit.GetNationalRank(i) < objRecruit.GetNationalRankLast(i) Then
                            y(2) = "(<font color='green'>+" & objRecruit.GetNationalRankLast(i) - objRecruit.GetNationalRank(i) & "</font>)"
                        Else
                            If objRecruit.GetNationalRank(i) > objRecruit.GetNationalRankLast(i) Then
                                y(2) = "(<font color='red'>-" & objRecruit.GetNationalRank(i) - objRecruit.GetNationalRankLast(i) & "</font>)"
                            Else
                                y(2) = "(NC)"
                            End If
                        End If
                    Else
                        y(2) = "(<font color='red'>-" & 151 - objRecruit.GetNationalRankLast(i) & "</font>)"
                    End If
                Else
                    If objRecruit.GetNationalRank(i) > 0 Then
                        ' Newly ranked: the gain is measured from 151.
                        y(2) = "(<font color='green'>+" & 151 - objRecruit.GetNationalRank(i) & "</font>)"
                    Else
                        ' Unranked both times: NC without brackets.
                        y(2) = "NC"
                    End If
                End If
                sHTML &= "<div class='item'>"
                If i = 1 Then
                    sHTML &= "<div class='ui horizontal  label' style='background-color:#FF5F00; color:white'>National - Overall</div>"
                Else
                    If i = 2 Then
                        sHTML &= "<div class='ui horizontal  label' style='background-color:#FF5F00; color:white'>National - Position</div>"
                    End If
                End If
                sHTML &= "#" & y(1) & " " & y(2)
                sHTML &= "</div>"
            Next

            ' Regional NXT ranks follow the same rules as the national ones; a domestic region list
            ' holds 200, so its baseline is 201, and the others keep 151.
            For i As Integer = 1 To 2
                ' GetRegionRank(1) and (2) are the regional overall and position lines.
                If objRecruit.GetRegionRank(i) > 0 Then
                    y(1) = objRecruit.GetRegionRank(i)
                Else
                    y(1) = "NR"
                End If

                If objRecruit.GetRegionRankLast(i) > 0 Then
                    If objRecruit.GetRegionRank(i) > 0 Then
                        If objRecruit.GetRegionRank(i) < objRecruit.GetRegionRankLast(i) Then
                            y(2) = "(<font color='green'>+" & objRecruit.GetRegionRankLast(i) - objRecruit.GetRegionRank(i) & "</font>)"
                        Else
                            If objRecruit.GetRegionRank(i) > objRecruit.GetRegionRankLast(i) Then
                                y(2) = "(<font color='red'>-" & objRecruit.GetRegionRank(i) - objRecruit.GetRegionRankLast(i) & "</font>)"
                            Else
                                y(2) = "(NC)"
                            End If
                        End If
                    Else
                        ' Only the overall line of a country 1 recruit uses 201; the position line
                        ' and every other country use 151. A domestic recruit dropping off the
                        ' overall list from 180 shows -21.
                        y(2) = "(<font color='red'>-" & If(i = 1 And objRecruit.Country = 1, 201, 151) - objRecruit.GetRegionRankLast(i) & "</font>)"
                    End If
                Else
                    If objRecruit.GetRegionRank(i) > 0 Then
                        ' A domestic recruit new at 150 shows +51 on the overall line but +1 on
                        ' the position line.
                        y(2) = "(<font color='green'>+" & If(i = 1 And objRecruit.Country = 1, 201, 151) - objRecruit.GetRegionRank(i) & "</font>)"
                    Else
                        y(2) = "NC"
                    End If
                End If
                sHTML &= "<div class='item'>"
                If i = 1 Then
                    sHTML &= "<div class='ui horizontal  label' style='background-color:#333333; color:#FF5F00'>Regional - Overall</div>"
                Else
                    If i = 2 Then
                        sHTML &= "<div class='ui horizontal  label' style='background-color:#333333; color:#FF5F00'>Regional - Position</div>"
                    End If
                End If
                sHTML &= "#" & y(1) & " " & y(2)
                sHTML &= "</div>"
            Next

            sHTML &= "</div>"
        Else
            ' No team loaded: placeholder text only, under the heading.
            sHTML &= "<i>No Information Available</i>"
        End If

        g_webUI.html("#reccard_nxtrankarea") = sHTML

        objRecruit = Nothing

        ' bIsWatched and bIsScouted are reused here. bIsWatched now means on the team's call list
        ' and bIsScouted on its watch list, each checked across 50 slots against g_SelectedPID.
        bIsWatched = False
        ' bIsScouted now stands for the watch list.
        bIsScouted = False
        ' With no team both flags stay False, and the buttons below are disabled anyway, because
        ' bHC and bRecC were also left False.
        If recruitTeamID > 0 Then
            ' get recruit call and watch list
            For i As Integer = 1 To 50

                ' Both lists are checked in the same 50-slot pass, with no early exit.
                If TeamList.Item(recruitTeamID).GetCallList(i) = g_SelectedPID Then
                    bIsWatched = True
                End If
                If TeamList.Item(recruitTeamID).GetWatchList(i) = g_SelectedPID Then
                    bIsScouted = True
                End If
            Next

        End If

        sHTML = "<div class='ui two column grid'>"
        sHTML &= "<div class='ui column'>"
        ' Both the head coach and the assigned coach can change the lists; anyone else gets
        ' disabled buttons.
        If bHC = True Or bRecC = True Then
            ' A listed recruit gets a red Drop button and an unlisted one a green Add button; the
            ' two differ only in colour, text and id.
            If bIsWatched = True Then
                sHTML &= "<button type='button' class='ui mini labeled icon fluid red button' id='btnrc_removecalllist'>"
                sHTML &= "<i class='fax icon'></i>"
                sHTML &= "Drop Call List"
            Else
                sHTML &= "<button type='button' class='ui mini labeled icon fluid green button' id='btnrc_addcalllist'>"
                sHTML &= "<i class='fax icon'></i>"
                sHTML &= "Add Call List"
            End If
            sHTML &= "</button>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column'>"
            If bIsScouted = True Then
                sHTML &= "<button type='button' class='ui mini labeled icon fluid red button' id='btnrc_removewatchlist'>"
                sHTML &= "<i class='binoculars icon'></i>"
                sHTML &= "Drop Watch List"
            Else
                sHTML &= "<button type='button' class='ui mini labeled icon fluid green button' id='btnrc_addwatchlist'>"
                sHTML &= "<i class='binoculars icon'></i>"
                sHTML &= "Add Watch List"
            End If
            sHTML &= "</button>"
            sHTML &= "</div>"
            sHTML &= "</div>"
        Else
            ' The disabled buttons carry no id attribute, unlike the enabled ones.
            sHTML &= "<button type='button' class='ui mini labeled icon fluid disabled button'>"
            sHTML &= "<i class='fax icon'></i>"
            sHTML &= "Call List"
            sHTML &= "</button>"
            sHTML &= "</div>"
            sHTML &= "<div class='ui column'>"
            sHTML &= "<button type='button' class='ui mini labeled icon fluid disabled button'>"
            sHTML &= "<i class='binoculars icon'></i>"
            sHTML &= "Watch List"
            sHTML &= "</button>"
            sHTML &= "</div>"
            ' Closes the two-column grid in this branch too, so both branches leave the same
            ' structure.
            sHTML &= "</div>"
        End If

        ' Notes box, capped at 675 pixels, with the list scrolling inside 600.
        sHTML &= "<div class='ui tiny inverted message' style='max-height:675px'>"
        sHTML &= "<ul class='list' style='height:600px; overflow-y:scroll'>"

        If League.CoachLoaded > 0 Then
            ' Notes come from the coach's own database, newest first.
            lRC = g_ownerDB(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitNotes WHERE RecruitID = " & g_SelectedPID & " ORDER BY Date Desc")
            ' Each note becomes one list item, with its converted date in brackets.
            For Each dtItem As Dictionary(Of String, Object) In lRC
                ' ConvertDate turns the stored Date value into display text.
                sHTML &= "<li>" & dtItem("Note") & " (" & ConvertDate(dtItem("Date")) & ")" & "</li>"
            Next
        End If

        sHTML &= "</ul></div>"

        g_webUI.html("#reccard_recnotes") = sHTML

        ' Recomputes the team id and coach flags itself and sets the stored costs used by the
        ' load* actions.
        SetupActions()

        ' Thirteen entries on every path: cardorder and the twelve grade keys.
        Return dtRC

    End Function

    ''' <summary>
    ''' Builds the scholarship, film, live scouting, hosting, home visit and text buttons. It also
    ''' stores in iCosts the prices that the load* methods later charge. Everything is shown
    ''' disabled when there is no loaded team, before day 57, or on day 365.
    ''' </summary>
    Private Sub SetupActions()

        ' A single counter shared by every slot loop below. It is declared outside the loops
        ' because each loop assigns it to stop early.
        Dim i As Integer
        Dim rID As Integer
        Dim s As String
        ' Calendar phase letter that gates live scouting, hosting and home visits; film and
        ' scholarships ignore it.
        Dim sPhase As String
        ' Set when the recruit already sits in the slot list being checked, which turns that
        ' button into a disabled Scheduled.
        Dim bCB As Boolean
        ' Slots remaining per action. Each stays 0 when every slot is taken, and the full-slot
        ' test then shows Zero Remain instead.
        Dim iIN, iLive, iHost, iOUT As Integer

        sPhase = ""

        ' Calendar phase from the game date: through 63 Q, 64 to 77 E, 78 to 84 D, 85 to 91 E, 92
        ' to 133 Q, 134 to 161 C, 162 to 203 Q, 204 to 322 E, 323 to 329 C, 330 to 336 Q, 337 to
        ' 343 D, 344 to 365 C. Past 365 it stays empty, which blocks nothing. Live scouting needs
        ' E, hosting accepts anything but D, and home visits need C.
        If League.GameDate <= 63 Then
            sPhase = "Q"
        Else
            If League.GameDate <= 77 Then
                sPhase = "E"
            Else
                If League.GameDate <= 84 Then
                    sPhase = "D"
                Else
                    If League.GameDate <= 91 Then
                        sPhase = "E"
                    Else
                        If League.GameDate <= 133 Then
                            sPhase = "Q"
                        Else
                            If League.GameDate <= 161 Then
                                sPhase = "C"
                            Else
                                If League.GameDate <= 203 Then
                                    sPhase = "Q"
                                Else
                                    If League.GameDate <= 322 Then
                                        sPhase = "E"
                                    Else
                                        If League.GameDate <= 329 Then
                                            sPhase = "C"
                                        Else
                                            If League.GameDate <= 336 Then
                                                sPhase = "Q"
                                            Else
                                                If League.GameDate <= 343 Then
                                                    sPhase = "D"
                                                Else
                                                    If League.GameDate <= 365 Then
                                                        sPhase = "C"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If League.CoachLoaded > 0 Then
            rID = CoachList.Item(League.CoachLoaded).TeamID
        Else
            rID = 0
        End If

        ' Recomputed here rather than taken from ShowRecruitCardItems, with the same
        ' head-coach-first rule, so this method can run on its own.
        bHC = False
        bRecC = False

        If rID > 0 Then
            If TeamList.Item(rID).GetCoachID(1) = UserLoaded Then
                bHC = True
            Else
                If TeamList.Item(rID).GetCoachID(TeamList.Item(rID).GetAssignedCoach(1)) = UserLoaded Then
                    bRecC = True
                End If
            End If
        End If

        ' Actions open only from day 57 and are closed on day 365.
        If rID > 0 And (League.GameDate > 56 And League.GameDate <> 365) Then

            iCosts(1) = 5
            ' The film price is a flat 20 wherever the recruit lives.
            iCosts(2) = 20

            ' Travel prices for live scouting, hosting and home visits by distance. Same state (or
            ' an MD recruit for a DC team) costs 75/125/125, and a close state costs 650/550/700.
            ' Farther away, country 1 costs 850/750/900 and any other country 1850/2350/2100.
            ' Country only matters once the state is not close.
            If GetCloseStates(TeamList.Item(rID).GetState, RecruitList.Item(g_SelectedPID).GetHomeState) = False Then
                ' For states that are not close, domestic and international recruits are priced
                ' differently.
                If RecruitList.Item(g_SelectedPID).Country = 1 Then
                    iCosts(3) = 850
                    iCosts(4) = 750
                    iCosts(5) = 900
                Else
                    iCosts(3) = 1850
                    iCosts(4) = 2350
                    iCosts(5) = 2100
                End If
            Else
                ' This exact-state test runs only once GetCloseStates has returned True. The
                ' MD-for-DC price therefore applies only when GetCloseStates treats that pair as
                ' close.
                If RecruitList.Item(g_SelectedPID).GetHomeState = TeamList.Item(rID).GetState Or (RecruitList.Item(g_SelectedPID).GetHomeState = "MD" And TeamList.Item(rID).GetState = "DC") Then
                    iCosts(3) = 75
                    iCosts(4) = 125
                    iCosts(5) = 125
                Else
                    ' A close but different state.
                    iCosts(3) = 650
                    iCosts(4) = 550
                    iCosts(5) = 700
                End If
            End If

            ' Slots are filled from 1 upward, so the first empty slot tells how many are left. An
            ' empty slot 4 means three are used and 11 - 4 = 7 remain. With every slot full iIN
            ' stays 0, and the button below shows Zero Remain instead.
            For i = 1 To 10
                If TeamList.Item(rID).GetGameTapes(i) = 0 Then
                    iIN = 11 - i
                    ' Setting the counter to the upper bound makes Next end the loop after this
                    ' pass, so only the first empty slot counts. Every slot loop in this file ends
                    ' the same way.
                    i = 10
                End If
            Next

            ' Same count for the three live scouting slots: 4 - i remaining.
            For i = 1 To 3
                ' Example: slot 1 filled and slot 2 empty gives 4 - 2 = 2 left.
                If TeamList.Item(rID).GetScoutLive(i) = 0 Then
                    iLive = 4 - i
                    i = 3
                End If
            Next

            For i = 1 To 3
                ' Three hosting slots, counted the same way as live scouting.
                If TeamList.Item(rID).GetHosting(i) = 0 Then
                    iHost = 4 - i
                    i = 3
                End If
            Next

            ' Four home visit slots, so 5 - i remaining.
            For i = 1 To 4
                If TeamList.Item(rID).GetVisiting(i) = 0 Then
                    ' Example: slot 1 empty gives 5 - 1 = 4 left.
                    iOUT = 5 - i
                    i = 4
                End If
            Next

            Dim objRecruit As clsRecruit
            ' Loaded only for a team on an open date, and released at the end of this branch.
            objRecruit = RecruitList(g_SelectedPID)

            ' An existing offer shows as accepted when the recruit is committed to this team;
            ' otherwise only the head coach may revoke it.
            If objRecruit.GetScholarshipOffer(rID) = True Then
                ' Committed to this team: a disabled green Scholarship Accepted button that keeps
                ' the offer button id.
                If objRecruit.CommittedTeam = rID Then
                    s = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnrc_offerscholarship'>"
                    s &= "<i class='graduation cap icon'></i>"
                    s &= "Scholarship Accepted"
                    s &= "</button>"
                Else
                    ' The live revoke button goes to the head coach only, while
                    ' loadRCRevokeScholarship itself also accepts the assigned coach.
                    If bHC = True Then
                        s = "<button type='button' class='ui labeled icon fluid red button' id='btnrc_revokescholarship'>"
                        s &= "<i class='graduation cap icon'></i>"
                        s &= "Revoke Scholarship"
                        s &= "</button>"
                    Else
                        s = "<button type='button' class='ui labeled icon fluid red disabled button' id='btnrc_revokescholarship'>"
                        s &= "<i class='graduation cap icon'></i>"
                        s &= "Revoke Scholarship"
                        s &= "</button>"
                    End If
                End If
            Else
                ' With no scholarships left, nobody can offer.
                If TeamList.Item(rID).ScholarshipsAvail > 0 Then
                    If bHC = True Then
                        ' From day 274, a Year 0 recruit below the team's minimum test score
                        ' cannot be offered a scholarship. Before that the SAT is not checked.
                        If League.GameDate >= 274 Then
                            ' Example: a Year 0 recruit with SAT 900 against a minimum of 1000
                            ' gets the disabled SAT Score Too Low button. A Year 2 recruit is not
                            ' tested at all.
                            If (objRecruit.SAT < GetMinTestScore(rID) And objRecruit.Year = 0) Then
                                s = "<button type='button' class='ui labeled icon fluid red disabled button' id='btnrc_offerscholarship'>"
                                s &= "<i class='graduation cap icon'></i>"
                                s &= "SAT Score Too Low"
                            Else
                                s = "<button type='button' class='ui labeled icon fluid green button' id='btnrc_offerscholarship'>"
                                s &= "<i class='graduation cap icon'></i>"
                                s &= "Offer Scholarship (" & TeamList.Item(rID).ScholarshipsAvail & " Left)"
                            End If
                        Else
                            s = "<button type='button' class='ui labeled icon fluid green button' id='btnrc_offerscholarship'>"
                            s &= "<i class='graduation cap icon'></i>"
                            s &= "Offer Scholarship (" & TeamList.Item(rID).ScholarshipsAvail & " Left)"
                        End If
                        ' Closes whichever of the three head-coach buttons was opened above.
                        s &= "</button>"
                    Else
                        ' Only the head coach gets a live offer button here.
                        s = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnrc_offerscholarship'>"
                        s &= "<i class='graduation cap icon'></i>"
                        s &= "Offer Scholarship"
                        s &= "</button>"
                    End If
                Else
                    ' The team has no scholarships left to offer.
                    s = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnrc_offerscholarship'>"
                    s &= "<i class='graduation cap icon'></i>"
                    s &= "No Scholarships Remain"
                    s &= "</button>"
                End If
            End If

            ' The scholarship area is filled in every branch above.
            g_webUI.html("#rcscholarship_area") = s

            bCB = False

            ' A recruit already on a game tape slot shows as Scheduled whatever the budget.
            For i = 1 To 10
                ' The slots hold the recruit's RecruitID, which is what loadRCFilm stores.
                If TeamList.Item(rID).GetGameTapes(i) = objRecruit.RecruitID Then
                    bCB = True
                End If
            Next

            s = ""
            If bCB = True Then
                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_watchfilm'>"
                s &= "<i class='video icon'></i>"
                s &= "Scheduled"
                s &= "</button>"
            Else
                ' Budget is checked before slot availability, so a team out of money sees No
                ' Budget Left even with free slots.
                If TeamList.Item(rID).CurrentBudget < iCosts(2) Then
                    ' Film is blocked when the budget is under the 20 price.
                    s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_watchfilm'>"
                    s &= "<i class='video icon'></i>"
                    s &= "No Budget Left"
                    s &= "</button>"
                Else
                    ' Slot 10 empty means at least one tape slot is free, since slots fill from
                    ' the front.
                    If TeamList.Item(rID).GetGameTapes(10) = 0 Then
                        ' The head coach and the assigned coach both get a live film button.
                        If bHC = True Or bRecC = True Then
                            s &= "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnrc_watchfilm'>"
                        Else
                            s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_watchfilm'>"
                        End If
                        s &= "<i class='video icon'></i>"
                        ' iIN is at least 1 here, because an empty slot 10 means the count loop
                        ' found a free slot.
                        s &= "Watch Film (" & iIN & " Left)"
                        s &= "</button>"
                    Else
                        ' Slot 10 is taken, so every tape slot is in use.
                        s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_watchfilm'>"
                        s &= "<i class='video icon'></i>"
                        s &= "Zero Remain"
                        s &= "</button>"
                    End If
                End If
            End If
            ' The price tag is added in every branch, including Scheduled and Unavailable.
            s &= "<div class='ui small blue label' style='position:fixed; top:250px; left:650px'>"
            s &= "<i class='money bill wave icon'></i> $" & iCosts(2) & "</br>"
            s &= "</div>"

            g_webUI.html("#rcfilm_area") = s


            s = ""

            bCB = False

            For i = 1 To 3
                If TeamList.Item(rID).GetScoutLive(i) = objRecruit.RecruitID Then
                    bCB = True
                End If
            Next

            If bCB = True Then
                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_scoutlive'>"
                s &= "<i class='plane icon'></i>"
                s &= "Scheduled"
                s &= "</button>"
            Else
                ' Live scouting is only open in phase E.
                If sPhase = "C" Or sPhase = "Q" Or sPhase = "D" Then
                    ' A grey Unavailable button outside phase E.
                    s &= "<button type='button' class='ui labeled icon fluid grey disabled button' id='btnrc_scoutlive'>"
                    s &= "<i class='plane icon'></i>"
                    s &= "Unavailable"
                    s &= "</button>"
                Else
                    ' The budget is checked against the distance price chosen above.
                    If TeamList.Item(rID).CurrentBudget < iCosts(3) Then
                        s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_scoutlive'>"
                        s &= "<i class='plane icon'></i>"
                        s &= "No Budget Left"
                        s &= "</button>"
                    Else
                        ' Slot 3 empty means a live scouting slot is free.
                        If TeamList.Item(rID).GetScoutLive(3) = 0 Then
                            If bHC = True Or bRecC = True Then
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnrc_scoutlive'>"
                            Else
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_scoutlive'>"
                            End If
                            s &= "<i class='plane icon'></i>"
                            ' Example label: Scout Live (2) Left.
                            s &= "Scout Live (" & iLive & ") Left"
                            s &= "</button>"
                        Else
                            s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_scoutlive'>"
                            s &= "<i class='plane icon'></i>"
                            s &= "Zero Remain"
                            s &= "</button>"
                        End If
                    End If
                End If
            End If
            s &= "<div class='ui small blue label' style='position:fixed; top:250px; left:900px'>"
            s &= "<i class='money bill wave icon'></i> $" & iCosts(3) & "</br>"
            s &= "</div>"

            g_webUI.html("#rclive_area") = s

            s = ""
            bCB = False

            For i = 1 To 3
                If TeamList.Item(rID).GetHosting(i) = objRecruit.RecruitID Then
                    bCB = True
                End If
            Next

            If bCB = True Then
                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_hostrecruit'>"
                s &= "<i class='school icon'></i>"
                s &= "Scheduled"
                s &= "</button>"
            Else
                ' Hosting is closed only in phase D.
                If sPhase = "D" Then
                    ' A grey Unavailable button only in phase D.
                    s &= "<button type='button' class='ui labeled icon fluid grey disabled button' id='btnrc_hostrecruit'>"
                    s &= "<i class='school icon'></i>"
                    s &= "Unavailable"
                    s &= "</button>"
                Else
                    If TeamList.Item(rID).CurrentBudget < iCosts(4) Then
                        s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_hostrecruit'>"
                        s &= "<i class='school icon'></i>"
                        s &= "No Budget Left"
                        s &= "</button>"
                    Else
                        ' Slot 3 empty means a hosting slot is free.
                        If TeamList.Item(rID).GetHosting(3) = 0 Then
                            ' A recruit who has already visited this team cannot be hosted again.
                            If (bHC = True Or bRecC = True) And objRecruit.GetVisited(TeamList.Item(rID).TeamID) = False Then
                                ' Live only for the head coach or the assigned coach, and only
                                ' before the recruit has visited this team.
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnrc_hostrecruit'>"
                            Else
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_hostrecruit'>"
                            End If
                            s &= "<i class='school icon'></i>"
                            s &= "Host Recruit (" & iHost & " Left)"
                            s &= "</button>"
                        Else
                            s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_hostrecruit'>"
                            s &= "<i class='school icon'></i>"
                            s &= "Zero Remain"
                            s &= "</button>"
                        End If
                    End If
                End If
            End If
            s &= "<div class='ui small blue label' style='position:fixed; top:250px; left:1160px'>"
            s &= "<i class='money bill wave icon'></i> $" & iCosts(4) & "</br>"
            s &= "</div>"

            g_webUI.html("#rchost_area") = s

            s = ""
            bCB = False

            For i = 1 To 4
                If TeamList.Item(rID).GetVisiting(i) = objRecruit.RecruitID Then
                    bCB = True
                End If
            Next

            If bCB = True Then
                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_visitrecruit'>"
                s &= "<i class='home icon'></i>"
                s &= "Scheduled"
                s &= "</button>"
            Else
                ' Home visits are only open in phase C.
                If sPhase = "Q" Or sPhase = "D" Or sPhase = "E" Then
                    ' A grey Unavailable button outside phase C.
                    s &= "<button type='button' class='ui labeled icon fluid grey disabled button' id='btnrc_visitrecruit'>"
                    s &= "<i class='home icon'></i>"
                    s &= "Unavailable"
                    s &= "</button>"
                Else
                    If TeamList.Item(rID).CurrentBudget < iCosts(5) Then
                        s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_visitrecruit'>"
                        s &= "<i class='home icon'></i>"
                        s &= "No Budget Left"
                        s &= "</button>"
                    Else
                        ' Slot 4 empty means a home visit slot is free.
                        If TeamList.Item(rID).GetVisiting(4) = 0 Then
                            ' Home visits are for the head coach only; the assigned coach sees the
                            ' button disabled.
                            If bHC = True Then
                                ' Only the head coach gets a live home visit button.
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnrc_visitrecruit'>"
                            Else
                                s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_visitrecruit'>"
                            End If
                            s &= "<i class='home icon'></i>"
                            s &= "Visit Recruit (" & iOUT & " Left)"
                            s &= "</button>"
                        Else
                            s &= "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_visitrecruit'>"
                            s &= "<i class='home icon'></i>"
                            s &= "Zero Remain"
                            s &= "</button>"
                        End If
                    End If
                End If
            End If
            s &= "<div class='ui small blue label' style='position:fixed; top:250px; left:1420px'>"
            s &= "<i class='money bill wave icon'></i> $" & iCosts(5) & "</br>"
            s &= "</div>"

            g_webUI.html("#rcvisit_area") = s

            ' Texting needs questions left and the head coach. The label shows the remaining share
            ' of 20, so 13 left reads 65%.
            If TeamList.Item(rID).QuestionsLeft > 0 And bHC = True Then
                ' Int truncates, so 7 questions left gives 35%.
                iTime = Int((TeamList.Item(rID).QuestionsLeft / 20) * 100)

                ' A live text button for the head coach with questions left.
                s = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btn_rctext'>"
                s &= "<i class='mobile alternate icon'></i>"
                s &= "Text Recruit (" & iTime & "% left)"
                s &= "</button>"
                g_webUI.html("#rctext_area") = s
            Else
                ' Disabled for anyone else, or when no questions are left.
                s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btn_rctext'>"
                s &= "<i class='mobile alternate icon'></i>"
                s &= "Text Recruit"
                s &= "</button>"
                g_webUI.html("#rctext_area") = s
            End If
            objRecruit = Nothing
        Else
            ' No team, or a closed date: all six buttons are disabled with no price tags, and
            ' iCosts is left as it was.
            s = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnrc_offerscholarship'>"
            s &= "<i class='graduation cap icon'></i>"
            s &= "Offer Scholarship"
            s &= "</button>"

            g_webUI.html("#rcscholarship_area") = s

            s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_watchfilm'>"
            s &= "<i class='video icon'></i>"
            s &= "Watch Film"
            s &= "</button>"

            g_webUI.html("#rcfilm_area") = s

            s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_scoutlive'>"
            s &= "<i class='plane icon'></i>"
            s &= "Scout Live"
            s &= "</button>"

            g_webUI.html("#rclive_area") = s

            s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_hostrecruit'>"
            s &= "<i class='school icon'></i>"
            s &= "Host Recruit"
            s &= "</button>"

            g_webUI.html("#rchost_area") = s

            s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btnrc_visitrecruit'>"
            s &= "<i class='home icon'></i>"
            s &= "Visit Recruit"
            s &= "</button>"

            g_webUI.html("#rcvisit_area") = s

            s = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btn_rctext'>"
            s &= "<i class='mobile alternate icon'></i>"
            s &= "Text Recruit"
            s &= "</button>"

            g_webUI.html("#rctext_area") = s
        End If

    End Sub

    ''' <summary>
    ''' Steps back through CardOrder, and from slot 1 wraps to the last filled slot.
    ''' </summary>
    Public Function ShowLastRecruit()

        ' Any slot above 1 simply steps back; slot 1, 0 or -1 takes the wrap branch.
        If CardLocation > 1 Then
            CardLocation -= 1
            g_SelectedPID = CardOrder(CardLocation)
            ShowRecruitCard()
            ' Only the header is rebuilt here, and vbDisplayNewRecruitCard is called rather than
            ' the first-show script.
            g_webUI.executeJavaScript("vbDisplayNewRecruitCard()")
        Else
            ' CardOrder is packed from slot 1 and ends at the first 0; with 40 recruits filled,
            ' this lands on slot 40.
            For i As Integer = 1 To 1800
                ' Slot i holding 0 marks the end of the packed list.
                If CardOrder(i) = 0 Then
                    ' If slot 1 already holds 0, this gives 0, and slot 0 is read below.
                    CardLocation = i - 1
                    i = 1800
                Else
                    ' A list with no 0 in slots 1 to 1800 lands on slot 1800.
                    If i = 1800 Then
                        CardLocation = 1800
                    End If
                End If
            Next
            g_SelectedPID = CardOrder(CardLocation)
            ShowRecruitCard()
            g_webUI.executeJavaScript("vbDisplayNewRecruitCard()")
        End If
        ' The Function has no declared type and always returns Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Steps forward, wrapping to slot 1 at slot 1800 or when the next slot holds 0.
    ''' </summary>
    Public Function ShowNextRecruit()
        ' Slot 1800 is the last, so it wraps to slot 1 without reading past it.
        If CardLocation = 1800 Then
            CardLocation = 1
            g_SelectedPID = CardOrder(CardLocation)
            ShowRecruitCard()
            g_webUI.executeJavaScript("vbDisplayNewRecruitCard()")
        Else
            ' Example: on slot 40 with slot 41 holding 0, the card wraps back to slot 1.
            If CardOrder(CardLocation + 1) > 0 Then
                CardLocation += 1
            Else
                CardLocation = 1
            End If
            g_SelectedPID = CardOrder(CardLocation)
            ' As with stepping back, only the header is rebuilt.
            ShowRecruitCard()
            g_webUI.executeJavaScript("vbDisplayNewRecruitCard()")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Offers this team's scholarship to the selected recruit and uses one up. The head coach or
    ''' the assigned coach may do it. For anyone else nothing changes, but the action area is still
    ''' cleared.
    ''' </summary>
    Public Function loadRCOfferScholarship()

        Dim rTeam As Integer

        ' Needs a loaded coach, since CoachList.Item(League.CoachLoaded) is read without the
        ' CoachLoaded > 0 test used elsewhere.
        rTeam = CoachList.Item(League.CoachLoaded).TeamID
        ' The head coach in slot 1 or the coach in the GetAssignedCoach(1) slot may act; Or
        ' evaluates both lookups.
        If TeamList.Item(rTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(rTeam).GetCoachID(TeamList.Item(rTeam).GetAssignedCoach(1)) = UserLoaded Then
            RecruitList.Item(g_SelectedPID).SetScholarshipOffer(True, rTeam)
            ' ScholarshipsAvail is not checked here. SetupActions shows a live offer button only
            ' while it is above 0.
            TeamList.Item(rTeam).ScholarshipsAvail -= 1
        End If
        ' Clears the action area for any caller, permitted or not.
        g_webUI.html("#recruitactions") = ""

        Return Nothing
    End Function

    ''' <summary>
    ''' Withdraws the offer, cuts this team's interest by 40, and clears the recruit's verbal,
    ''' signed and committed state when he is committed to this team. The scholarship goes back to
    ''' the team's count. Same permission rule as the offer.
    ''' </summary>
    Public Function loadRCRevokeScholarship()

        Dim rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID
        If TeamList.Item(rTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(rTeam).GetCoachID(TeamList.Item(rTeam).GetAssignedCoach(1)) = UserLoaded Then
            With RecruitList.Item(g_SelectedPID)
                .SetScholarshipOffer(False, rTeam)
                ' Interest drops by a flat 40 with no floor here, so 25 becomes -15.
                .SetInterest(.GetInterest(rTeam) - 40, rTeam)
                ' Only a recruit committed to this team loses his verbal, signing and commitment.
                If .CommittedTeam = rTeam Then
                    .Verbal = False
                    .Signed = False
                    .CommittedTeam = 0
                End If
            End With
            ' The scholarship comes back whether or not the offer had been accepted.
            TeamList.Item(rTeam).ScholarshipsAvail += 1
        End If
        g_webUI.html("#recruitactions") = ""

        Return Nothing

    End Function

    ''' <summary>
    ''' Books the selected recruit into the first empty of the ten tape slots and charges the film
    ''' price stored by SetupActions.
    ''' </summary>
    Public Function loadRCFilm()

        Dim rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' First empty slot of ten; the later slots are not scanned.
        For i As Integer = 1 To 10
            If TeamList.Item(rTeam).GetGameTapes(i) = 0 Then
                ' Stores the recruit's RecruitID, which SetupActions matches to show Scheduled.
                TeamList.Item(rTeam).SetGameTapes(RecruitList.Item(g_SelectedPID).RecruitID, i)
                i = 10
            End If
        Next

        ' Charged once per call, after the loop, using the film price stored by SetupActions.
        TeamList.Item(rTeam).CurrentBudget -= iCosts(2)

        g_webUI.html("#recruitactions") = ""

        Return Nothing
    End Function

    ''' <summary>
    ''' Books the first empty of the three live scouting slots and charges iCosts(3).
    ''' </summary>
    Public Function loadRCScoutLive()

        Dim rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' Three slots; the first empty one is taken.
        For i As Integer = 1 To 3
            If TeamList.Item(rTeam).GetScoutLive(i) = 0 Then
                TeamList.Item(rTeam).SetScoutLive(RecruitList.Item(g_SelectedPID).RecruitID, i)
                i = 3
            End If
        Next

        ' Charges the distance-based live price that SetupActions stored.
        TeamList.Item(rTeam).CurrentBudget -= iCosts(3)

        g_webUI.html("#recruitactions") = ""

        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the recruit to visit. Acceptance depends on national rank, distance, and the team's
    ''' combined current and historical prestige. On acceptance the first empty hosting slot is
    ''' taken and iCosts(4) charged. On refusal nothing is charged and the button becomes Visit
    ''' Declined.
    ''' </summary>
    Public Function loadRCHost()

        Dim rTeam As Integer
        ' Starts False, so every path that does not set it ends in a refusal.
        Dim bVisited As Boolean
        Dim sHTML As String

        Dim objRecruit As clsRecruit

        rTeam = CoachList.Item(League.CoachLoaded).TeamID
        objRecruit = RecruitList.Item(g_SelectedPID)

        ' A recruit ranked worse than 500 nationally accepts only a team from his own state.
        If objRecruit.GetWSSNRank(1) > 500 Then
            ' Ranked worse than 500: the team's state must equal the recruit's home state exactly.
            If objRecruit.GetHomeState = TeamList.Item(rTeam).GetState Then
                bVisited = True
            End If
        Else
            ' A recruit ranked 201 to 500 accepts a same-state or close-state team.
            If objRecruit.GetWSSNRank(1) > 200 Then
                ' Ranks 201 to 500: the same state, or GetCloseStates returning True.
                If objRecruit.GetHomeState = TeamList.Item(rTeam).GetState Or GetCloseStates(TeamList.Item(rTeam).GetState, objRecruit.GetHomeState) = True Then
                    bVisited = True
                End If
            Else
                ' Top 200, and also an unranked recruit, since a rank of 0 passes neither test
                ' above.
                bVisited = False
                ' For a top-200 recruit, a combined current and historical prestige of 60 or more
                ' always wins the visit.
                If TeamList.Item(rTeam).CurrentPrestige + TeamList.Item(rTeam).HistoricalPrestige >= 60 Then
                    ' Example: current 35 plus historical 30 gives 65, an automatic yes.
                    bVisited = True
                Else
                    ' With a prestige sum of 40 to 59, close states always get the visit. Farther
                    ' away it takes a roll at or under the sum minus 10, or interest above 1. With
                    ' a sum of 50, a roll of 40 or less wins.
                    If TeamList.Item(rTeam).CurrentPrestige + TeamList.Item(rTeam).HistoricalPrestige >= 40 Then
                        If GetCloseStates(TeamList.Item(rTeam).GetState, objRecruit.GetHomeState) = True Then
                            bVisited = True
                        Else
                            If RandomRange(1, 100) <= TeamList.Item(rTeam).CurrentPrestige + TeamList.Item(rTeam).HistoricalPrestige - 10 Then
                                bVisited = True
                            Else
                                ' Interest above 1 still wins the visit after a failed roll.
                                If objRecruit.GetInterest(rTeam) > 1 Then
                                    bVisited = True
                                End If
                            End If
                        End If
                    Else
                        ' With a prestige sum under 40, the same state is accepted. Close states
                        ' need a roll at or under the sum minus 15, or interest above 1. Anything
                        ' farther is refused.
                        If objRecruit.GetHomeState = TeamList.Item(rTeam).GetState Then
                            bVisited = True
                        Else
                            If GetCloseStates(TeamList.Item(rTeam).GetState, objRecruit.GetHomeState) = True Then
                                ' Example: a prestige sum of 30 needs a roll of 15 or less.
                                If RandomRange(1, 100) <= TeamList.Item(rTeam).CurrentPrestige + TeamList.Item(rTeam).HistoricalPrestige - 15 Then
                                    bVisited = True
                                Else
                                    If objRecruit.GetInterest(rTeam) > 1 Then
                                        bVisited = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If bVisited = True Then
            For i As Integer = 1 To 3
                If TeamList.Item(rTeam).GetHosting(i) = 0 Then
                    ' Stores the RecruitID in the first empty hosting slot.
                    TeamList.Item(rTeam).SetHosting(objRecruit.RecruitID, i)
                    i = 3
                End If
            Next

            ' The price is charged only when the visit is accepted.
            TeamList.Item(rTeam).CurrentBudget -= iCosts(4)
        Else
            ' Declined: a red disabled button replaces the host area, and no slot or money is
            ' used.
            sHTML = "<button type='button' class='ui labeled icon fluid red disabled button' id='btnrc_hostrecruit'>"
            sHTML &= "<i class='school icon'></i>"
            sHTML &= "Visit Declined"
            sHTML &= "</button>"

            g_webUI.html("#rchost_area") = sHTML
        End If

        objRecruit = Nothing

        ' Cleared after either outcome.
        g_webUI.html("#recruitactions") = ""

        Return Nothing

    End Function

    ''' <summary>
    ''' Books the first empty of the four home visit slots, stores the chosen pitch under the same
    ''' slot index, then charges iCosts(5).
    ''' </summary>
    Public Function loadRCVisit(ByVal iPitch As Integer)

        Dim rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' Four home visit slots; the first empty one is taken.
        For i As Integer = 1 To 4
            If TeamList.Item(rTeam).GetVisiting(i) = 0 Then
                TeamList.Item(rTeam).SetVisiting(RecruitList.Item(g_SelectedPID).RecruitID, i)
                ' The pitch is stored under the same slot index as the recruit, so the two stay
                ' paired.
                TeamList.Item(rTeam).SetVisitPitch(iPitch, i)
                i = 4
            End If
        Next
        ' Charges the stored home visit price after the loop.
        TeamList.Item(rTeam).CurrentBudget -= iCosts(5)

        g_webUI.html("#recruitactions") = ""

        Return Nothing
    End Function

    ''' <summary>
    ''' Starts a text exchange with the selected recruit. It resets the choices and topic, records
    ''' the recruit in iCallerList, and shows the opening line and menu. A recruit with no interest
    ''' in this team opens with a brush-off, and sType becomes 'recruit_noint'.
    ''' </summary>
    Public Function ShowText()

        Dim sHTML As String
        Dim rID As Integer
        Dim sImg As String

        ' Choices and topic are cleared for a fresh exchange.
        iChoice(1) = 0
        iChoice(2) = 0
        iChoice(3) = 0
        iSubjectList = 0

        ' Later presses read this id even if g_SelectedPID changes.
        iCallerList = g_SelectedPID

        ' Team 0 when no coach is loaded, so the interest test below reads team 0.
        If League.CoachLoaded > 0 Then
            rID = CoachList.Item(League.CoachLoaded).TeamID
        Else
            rID = 0
        End If

        ' Set before the interest check; the no-interest branch overrides it.
        sType = "recruitinstruct1"

        ' The same photo path as the card header.
        sImg = "disk://graphics/players/" & RecruitList.Item(iCallerList).GetPhoto

        g_webUI.html("#rcimgcaller") = "<img src='" & sImg & "' style='max-width:98px; max-height:135px'>"

        ' Same jersey overlay rule as the card header.
        If RecruitList.Item(iCallerList).GetPhoto.Substring(0, 4) = "fac/" Or RecruitList.Item(iCallerList).GetPhoto = "default.png" Then

            g_webUI.html("#rcimgclothestop") = "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:98px; max-height:135px'>"
        Else
            g_webUI.html("#rcimgclothestop") = "<img src=''>"
        End If

        ' Full name as a heading.
        g_webUI.html("#rccallername") = "<h2>" & RecruitList.Item(iCallerList).GetFirstName & " " & RecruitList.Item(iCallerList).GetLastName & "</h2>"

        ' Interest above 0 opens the normal topic menu.
        If RecruitList.Item(iCallerList).GetInterest(rID) > 0 Then
            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Hey Coach. What's up?</div>"

            sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
            sHTML &= "<i class='quote left icon'></i>"
            sHTML &= "Just wanted to chat about things"
            sHTML &= "</button><br /><br /><br />"

            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
            sHTML &= "<i class='quote left icon'></i>"
            sHTML &= "I'd like to tell you about our school"
            sHTML &= "</button><br /><br /><br />"
            ' With extra reasons allowed, button 3 is the offer and button 4 stops texting;
            ' otherwise button 3 stops. loadRCResponse relies on this numbering.
            If League.AllowIllegalRec = True Then
                sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                sHTML &= "<i class='quote left icon'></i>"
                sHTML &= "I thought maybe I could offer you some extra reasons to come play for me"
                sHTML &= "</button><br /><br /><br />"
                sHTML &= "<button class='ui large labeled red icon button' id='btn-response4rc'>"
                sHTML &= "<i class='arrow circle left icon'></i>"
                sHTML &= "[stop texting]"
                sHTML &= "</button>"
            Else
                sHTML &= "<button class='ui large labeled red icon button' id='btn-response3rc'>"
                sHTML &= "<i class='arrow circle left icon'></i>"
                sHTML &= "[stop texting]"
                sHTML &= "</button>"
            End If

            g_webUI.html("#rcresponsearea") = sHTML
        Else
            ' No interest: the two replies, bowing out or pleading, are handled by the
            ' recruit_noint branch.
            sType = "recruit_noint"
            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Sorry Coach but I'm busy. Maybe some other time.</div>"

            sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
            sHTML &= "<i class='quote left icon'></i>"
            sHTML &= "Ok no problem."
            sHTML &= "</button><br /><br /><br />"

            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
            sHTML &= "<i class='quote left icon'></i>"
            sHTML &= "Just a couple quick texts?"
            sHTML &= "</button>"

            g_webUI.html("#rcresponsearea") = sHTML
        End If

        ' Declared without a type, and returns Nothing.
        Return Nothing

    End Function

    ''' <summary>
    ''' Handles one button press in the text exchange. iResponse is the button number, turned into
    ''' the zero-based a. Each step spends questions through UpdateQuestionsLeft, and once no
    ''' questions are left the recruit signs off.
    ''' </summary>
    Public Sub loadRCResponse(iResponse As Integer)

        ' subject list can be :
        ' 1 : personal
        ' 2 : school

        Dim a, r As Integer
        Dim sHTML As String

        ' Parameters for the prepared SQL statements, rebuilt before each statement.
        Dim objParams As New List(Of insertParameterSQLite)
        Dim sSQL As String

        Dim dtRecs As New List(Of Dictionary(Of String, Object))

        ' Known pitch priorities for the school menu, slots 1 to 7; each stays 0 when there is no
        ' row.
        Dim iPAR(7) As Integer
        Dim sReply As String
        Dim bParAware As Boolean

        Dim bExists As Boolean
        Dim bParControl As Boolean
        ' Reused: first as the brush-off choice, then as a top-list slot.
        Dim iOrder As Integer
        Dim bLoaded As Boolean
        ' Acceptance chance for an offer, later reused as the persuasion roll.
        Dim iCharge As Integer
        ' Roll compared against the coach's recruiting rating.
        Dim iRoll As Integer

        ' The user's team, found by looking UserLoaded up in CoachList.
        r = CoachList.Item(UserLoaded).TeamID
        ' Buttons are numbered from 1, so a is 0 for the first button.
        a = iResponse - 1

        ' With no questions left the press is not handled, and the final Else signs off.
        If TeamList.Item(r).QuestionsLeft > 0 Then
            ' sType picks the branch. An empty sType, left by EndCall, matches none of them, so a
            ' press after the exchange has ended changes nothing while questions remain.
            If sType = "recruitinstruct1" Then
                ' Set before the topic is read, so even a stop press passes through here before
                ' EndCall clears it.
                sType = "recruit_ok"
                ' Chat opens the personal topic, with questions about family or where the school
                ' ranks.
                If a = 0 Then
                    ' Topic 1; its two questions are answered only after the recruiting roll.
                    iSubjectList = 1
                    sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    sHTML &= "I wanted to ask you some questions about your family"
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    sHTML &= "So, what do you think about our school?"
                    sHTML &= "</button><br /><br /><br />"

                    ' The back button has its own id and returns through
                    ' loadRCResetRecruitResponse.
                    sHTML &= "<button class='ui large labeled black icon button' id='btn-response-backrc'>"
                    sHTML &= "<i class='back arrow left icon'></i>"
                    sHTML &= "[go back and choose a different topic]"
                    sHTML &= "</button><br /><br /><br />"
                    g_webUI.html("#rcresponsearea") = sHTML
                ElseIf a = 1 Then
                    ' Topic 2: the pitch menu marks each priority the coach has not learned yet.
                    iSubjectList = 2
                    ' Reads from the League.CoachLoaded database.
                    dtRecs = g_ownerDB(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & RecruitList(iCallerList).RecruitID)
                    ' No row for this recruit leaves all seven at 0, so every pitch is marked No
                    ' Info Yet.
                    If dtRecs.Count > 0 Then
                        iPAR(1) = dtRecs.Item(0)("Academics")
                        iPAR(2) = dtRecs.Item(0)("TeamPrestige")
                        iPAR(3) = dtRecs.Item(0)("Discipline")
                        iPAR(4) = dtRecs.Item(0)("PlayingTime")
                        iPAR(5) = dtRecs.Item(0)("Location")
                        iPAR(6) = dtRecs.Item(0)("ConfPrestige")
                        iPAR(7) = dtRecs.Item(0)("Facilities")
                    End If
                    sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    ' 0 means this priority has not been pitched yet.
                    If iPAR(1) = 0 Then
                        sHTML &= "Pitch Education <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Education"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(2) = 0 Then
                        sHTML &= "Pitch Team Prestige <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Team Prestige"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(3) = 0 Then
                        sHTML &= "Pitch Coach Discipline <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Coach Discipline"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response4rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(4) = 0 Then
                        sHTML &= "Pitch Playing Time <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Playing Time"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response5rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(5) = 0 Then
                        sHTML &= "Pitch School Location <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch School Location"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response6rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(6) = 0 Then
                        sHTML &= "Pitch Conference Prestige <sup >No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Conference Prestige"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response7rc'>"
                    sHTML &= "<i class='quote left icon'></i>"
                    If iPAR(7) = 0 Then
                        sHTML &= "Pitch Program Facilities <sup> No Info Yet</sup>"
                    Else
                        sHTML &= "Pitch Program Facilities"
                    End If
                    sHTML &= "</button><br /><br /><br />"

                    sHTML &= "<button class='ui large labeled black icon button' id='btn-response-backrc'>"
                    sHTML &= "<i class='back arrow left icon'></i>"
                    sHTML &= "[go back and choose a different topic]"
                    sHTML &= "</button><br /><br /><br />"
                    g_webUI.html("#rcresponsearea") = sHTML
                ElseIf a = 2 And League.AllowIllegalRec = True Then
                    iSubjectList = 3

                    sHTML = ""
                    ' One offer per recruit per team: once GetBribes is set, only the back button
                    ' shows.
                    If RecruitList.Item(iCallerList).GetBribes(r) > 0 Then
                        sHTML &= "<button class='ui large labeled black icon button' id='btn-response-backrc'>"
                        sHTML &= "<i class='back arrow left icon'></i>"
                        sHTML &= "[go back and choose a different topic]"
                        sHTML &= "</button><br /><br /><br />"
                        g_webUI.html("#rcresponsearea") = sHTML
                    Else
                        ' Each offer is listed only if the budget covers it. Button ids stay fixed
                        ' per offer, so a still maps to the same offer when only the cheaper ones
                        ' are shown.
                        If TeamList.Item(r).CurrentBudget >= 1000 Then

                            ' Assigned rather than appended, since sHTML is still empty at this
                            ' point.
                            sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "How would you like some free gear? (cost $1000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        If TeamList.Item(r).CurrentBudget >= 2000 Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "Did you get the latest gaming system yet? (cost $2000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        If TeamList.Item(r).CurrentBudget >= 5000 Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "How would you like to be a VIP at tonight's concert? (cost $5000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        If TeamList.Item(r).CurrentBudget >= 10000 Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response4rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "We can give you ten large reasons to play for our school... (cost $10000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        If TeamList.Item(r).CurrentBudget >= 20000 Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response5rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "You know if you come to our school we have a sweet apartment we can put you in. (cost $20000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        If TeamList.Item(r).CurrentBudget >= 35000 Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response6rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "You got a car, kid? We can get you one if you come here. (cost $35000)"
                            sHTML &= "</button><br /><br /><br />"
                        End If
                        ' The back button always follows; with a budget under 1000 it is the only
                        ' button.
                        sHTML &= "<button class='ui large labeled black icon button' id='btn-response-backrc'>"
                        sHTML &= "<i class='back arrow left icon'></i>"
                        sHTML &= "[go back and choose a different topic]"
                        sHTML &= "</button><br /><br /><br />"
                        g_webUI.html("#rcresponsearea") = sHTML
                    End If
                Else
                    ' Stopping here spends no questions.
                    g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Gotta go Coach. Chat later.</div>"
                    g_webUI.html("#rcresponsearea") = ""
                    EndCall(g_webUI)
                End If
            ElseIf sType = "recruit_ok" Then
                ' roll for recruiting influence check
                iRoll = RandomRange(1, 100)
                bParControl = False

                ' Example: a recruiting rating of 70 succeeds on a roll of 70 or less.
                If iRoll <= CoachList(League.CoachLoaded).GetRecruiting(1) Then
                    bParControl = True
                End If

                bParAware = False
                If bParControl = False Then
                    ' Failed roll: the recruit gives one of six brush-offs. The first four cost
                    ' one question and the last two cost two. The menu then resets to the topic
                    ' list.
                    iOrder = RandomRange(1, 6)

                    If iOrder = 1 Then
                        g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>IDK. Anything else?</div>"
                    Else
                        If iOrder = 2 Then
                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Not much to say about that.</div>"
                        Else
                            If iOrder = 3 Then
                                g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Not sure. Is that all?</div>"
                            Else
                                If iOrder = 4 Then
                                    g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'><em data-emoji='expressionless' class='small'></em></div>"
                                Else
                                    If iOrder = 5 Then
                                        g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Hey coach I got other things to do. Chat later?</div>"
                                    Else
                                        If iOrder = 6 Then
                                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'><em data-emoji='confused' class='small'></em></div>"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Brush-offs 1 to 4 cost one question; 5 and 6 cost two.
                    If iOrder <= 4 Then
                        UpdateQuestionsLeft(1)
                    Else
                        UpdateQuestionsLeft(2)
                    End If

                    If bParAware = False Then
                        ' Back to the topic menu, with the same button numbering as ShowText.
                        sType = "recruitinstruct1"

                        sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                        sHTML &= "<i class='quote left icon'></i>"
                        sHTML &= "Just wanted to chat about things"
                        sHTML &= "</button><br /><br /><br />"

                        sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                        sHTML &= "<i class='quote left icon'></i>"
                        sHTML &= "I'd like to tell you about our school"
                        sHTML &= "</button><br /><br /><br />"
                        If League.AllowIllegalRec = True Then
                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "I thought maybe I could offer you some extra reasons to come play for me"
                            sHTML &= "</button><br /><br /><br />"
                            sHTML &= "<button class='ui large labeled red icon button' id='btn-response4rc'>"
                            sHTML &= "<i class='arrow circle left icon'></i>"
                            sHTML &= "[stop texting]"
                            sHTML &= "</button>"
                        Else
                            sHTML &= "<button class='ui large labeled red icon button' id='btn-response3rc'>"
                            sHTML &= "<i class='arrow circle left icon'></i>"
                            sHTML &= "[stop texting]"
                            sHTML &= "</button>"
                        End If
                        g_webUI.html("#rcresponsearea") = sHTML
                    Else
                        g_webUI.html("#rcresponsearea") = ""
                        EndCall(g_webUI)
                        sType = ""
                    End If
                Else
                    ' successful, so get recruit info and skip parent info check
                    dtRecs = g_ownerDB(CoachList(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM RecruitSkills")
                    ' bExists ends True only when no row matched this recruit, and only then is a
                    ' row inserted with PARInfoUnlocked False.
                    bExists = True
                    ' Every row of the coach's RecruitSkills is scanned for this recruit.
                    For Each dtItem As Dictionary(Of String, Object) In dtRecs
                        If dtItem("RecruitID") = iCallerList Then
                            bExists = False
                        End If
                    Next

                    If bExists = True Then
                        objParams = New List(Of insertParameterSQLite)
                        ' A new row carries only the id and a locked parent flag.
                        objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                        objParams.Add(New insertParameterSQLite With {.name = "@PARInfoUnlocked", .value = False})
                        sSQL = "INSERT INTO RecruitSkills (RecruitID, PARInfoUnlocked) VALUES (@RecruitID, @PARInfoUnlocked)"
                        ' preparedInsert runs the statement with the parameters above.
                        g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                    End If

                    ' Row 0 is the one just ensured above.
                    dtRecs = g_ownerDB(CoachList(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & iCallerList)
                    ' The roll has passed, so the answer now depends on the topic.
                    If iSubjectList = 1 Then
                        ' personal
                        If a = 0 Then
                            ' The family question unlocks the parents' alma maters on the card and
                            ' adds a contact. It adds to PARControl only for a parent influence of
                            ' 4 or more; the card's Parent Control bar is PARControl over
                            ' TimesContacted.
                            objParams = New List(Of insertParameterSQLite)
                            objParams.Add(New insertParameterSQLite With {.name = "@PARInfoUnlocked", .value = True})
                            ' TimesContacted grows by one on every family answer.
                            objParams.Add(New insertParameterSQLite With {.name = "@TimesContacted", .value = dtRecs.Item(0)("TimesContacted") + 1})
                            ' PARControl grows only for a parent influence of 4 and up; otherwise
                            ' the old value is written back.
                            If RecruitList(iCallerList).ParentInfluence >= 4 Then
                                objParams.Add(New insertParameterSQLite With {.name = "@PARControl", .value = dtRecs.Item(0)("PARControl") + 1})
                            Else
                                objParams.Add(New insertParameterSQLite With {.name = "@PARControl", .value = dtRecs.Item(0)("PARControl")})
                            End If
                            objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                            sSQL = "UPDATE RecruitSkills SET PARInfoUnlocked = @PARInfoUnlocked, TimesContacted = @TimesContacted, PARControl = @PARControl WHERE RecruitID = @RecruitID"
                            ' The same preparedInsert call runs this UPDATE.
                            g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)

                            ' The reply text follows influence bands: 4 and up strict, 2 to 3
                            ' middle, below 2 loose.
                            If RecruitList(iCallerList).NumParents = 1 Then
                                ' Example: one parent with influence 3 gives the 'tough but worked
                                ' out' line.
                                If RecruitList(iCallerList).ParentInfluence >= 4 Then
                                    sReply = "Well, I live with only one of my parents but it is still a very strict household."
                                Else
                                    If RecruitList(iCallerList).ParentInfluence >= 2 Then
                                        sReply = "Well, I live with only one of my parents and that's been tough but worked out ok I guess."
                                    Else
                                        sReply = "Well, I live with only one of my parents but a lot of the time I'm sort of on my own anyway."
                                    End If
                                End If
                            Else
                                If RecruitList(iCallerList).ParentInfluence >= 4 Then
                                    sReply = "OK, well I live with both of my parents and they're really strict and overbearing sometimes."
                                Else
                                    If RecruitList(iCallerList).ParentInfluence >= 2 Then
                                        sReply = "OK, well I live with both of my parents and they're pretty nice people."
                                    Else
                                        sReply = "OK, well I live with both of my parents and they're really cool - they let me do pretty much what I like."
                                    End If
                                End If
                            End If

                            ' The alumni line compares both parent school slots with this team.
                            If RecruitList(iCallerList).GetParentsSchools(1) = r And RecruitList(iCallerList).GetParentsSchools(2) = r Then
                                ' Both parent slots equal this team.
                                sReply &= " There's alot of " & TeamList(r).GetSchoolName & " tradition in our house since both of my parents are alumni."
                            Else
                                ' Exactly one slot equals this team.
                                If RecruitList(iCallerList).GetParentsSchools(1) = r Or RecruitList(iCallerList).GetParentsSchools(2) = r Then
                                    sReply &= " There's a little bit of " & TeamList(r).GetSchoolName & " tradition in our house since one of my parents graduated from there."
                                Else
                                    ' Also covers parents with no recorded school.
                                    sReply &= " Neither of them attended your school."
                                End If
                            End If

                            ' Wealth bands: up to 2, 3 to 5, 6 to 8, above 8. The same wealth
                            ' value weighs in the offer charge below.
                            If RecruitList(iCallerList).ParentsWealth <= 2 Then
                                ' Example: wealth 2 gives the no-money line, and wealth 6 the
                                ' always-enough line.
                                sReply &= " We really don't have much money at all so if it were not for basketball I probably wouldn't be able to go to college."
                            Else
                                If RecruitList(iCallerList).ParentsWealth <= 5 Then
                                    sReply &= " We don't have a lot of money but we've managed to get by all these years."
                                Else
                                    If RecruitList(iCallerList).ParentsWealth <= 8 Then
                                        sReply &= " I grew up in a house where there was always enough money for just about anything I wanted."
                                    Else
                                        sReply &= " We're very wealthy and money was never an object in the house."
                                    End If
                                End If
                            End If

                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>" & sReply & "</div>"

                        Else
                            ' Where the school ranks on the recruit's top list.
                            If a = 1 Then
                                bLoaded = False
                                ' The loop has no early exit, so iOrder ends on the last slot
                                ' holding this team.
                                For i As Integer = 1 To 10
                                    If RecruitList(iCallerList).GetPlayerTop(i) = r Then
                                        bLoaded = True
                                        iOrder = i
                                    End If
                                Next

                                If bLoaded = True Then
                                    ' Slot 1 is number one, 2 to 3 is top three, 4 to 6 a
                                    ' candidate, and 7 to 10 further down.
                                    If iOrder = 1 Then
                                        sReply = "You guys are number one on my list!"
                                    Else
                                        If iOrder <= 3 Then
                                            ' Example: this team in slot 3 reads top three, and in
                                            ' slot 5 a candidate.
                                            sReply = "You're definitely in the top three."
                                        Else
                                            If iOrder <= 6 Then
                                                sReply = "You are on my list of candidates."
                                            Else
                                                sReply = "I'm thinking about you but have other schools I like better."
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Not in any of the ten slots.
                                    sReply = "Right now you're not on my list."
                                End If

                                g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>" & sReply & "</div>"
                            End If
                        End If
                        ' The personal topic always costs one question, whichever answer is given.
                        UpdateQuestionsLeft(1)
                    Else
                        If iSubjectList = 2 Then
                            ' school

                            objParams = New List(Of insertParameterSQLite)
                            ' Each pitch records the recruit's actual priority value into the
                            ' coach's RecruitSkills. That value later fills the Recruit Info bars
                            ' and removes the No Info Yet mark. sType briefly holds the topic
                            ' words for the reply.
                            If a = 0 Then
                                sType = "academics"
                                ' GetPlayerWants(1) is the real academics priority, now recorded
                                ' for this coach.
                                objParams.Add(New insertParameterSQLite With {.name = "@Academics", .value = RecruitList(iCallerList).GetPlayerWants(1)})
                                objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                sSQL = "UPDATE RecruitSkills SET Academics = @Academics WHERE RecruitID = @RecruitID"
                                g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                            Else
                                If a = 1 Then
                                    sType = "prestige"
                                    objParams.Add(New insertParameterSQLite With {.name = "@TeamPrestige", .value = RecruitList(iCallerList).GetPlayerWants(2)})
                                    objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                    sSQL = "UPDATE RecruitSkills SET TeamPrestige = @TeamPrestige WHERE RecruitID = @RecruitID"
                                    g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                Else
                                    If a = 2 Then
                                        sType = "discipline"
                                        objParams.Add(New insertParameterSQLite With {.name = "@Discipline", .value = RecruitList(iCallerList).GetPlayerWants(3)})
                                        objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                        sSQL = "UPDATE RecruitSkills SET Discipline = @Discipline WHERE RecruitID = @RecruitID"
                                        g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                    Else
                                        If a = 3 Then
                                            sType = "playing time"
                                            objParams.Add(New insertParameterSQLite With {.name = "@PlayingTime", .value = RecruitList(iCallerList).GetPlayerWants(4)})
                                            objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                            sSQL = "UPDATE RecruitSkills SET PlayingTime = @PlayingTime WHERE RecruitID = @RecruitID"
                                            g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                        Else
                                            If a = 4 Then
                                                sType = "playing close to home"
                                                objParams.Add(New insertParameterSQLite With {.name = "@Location", .value = RecruitList(iCallerList).GetPlayerWants(5)})
                                                objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                                sSQL = "UPDATE RecruitSkills SET Location = @Location WHERE RecruitID = @RecruitID"
                                                g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                            Else
                                                If a = 5 Then
                                                    sType = "conference prestige"
                                                    objParams.Add(New insertParameterSQLite With {.name = "@ConfPrestige", .value = RecruitList(iCallerList).GetPlayerWants(6)})
                                                    objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                                    sSQL = "UPDATE RecruitSkills SET ConfPrestige = @ConfPrestige WHERE RecruitID = @RecruitID"
                                                    g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                                Else
                                                    If a = 6 Then
                                                        sType = "facilities"
                                                        objParams.Add(New insertParameterSQLite With {.name = "@Facilities", .value = RecruitList(iCallerList).GetPlayerWants(7)})
                                                        objParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
                                                        sSQL = "UPDATE RecruitSkills SET Facilities = @Facilities WHERE RecruitID = @RecruitID"
                                                        g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, objParams)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Reply bands for the priority: 1 indifferent, 2 to 3 minor, 4 to 7
                            ' one factor, 8 to 9 major, 10 top.
                            If RecruitList(iCallerList).GetPlayerWants(a + 1) = 1 Then
                                ' Priority 1 gives the dismissive line with the topic word.
                                sReply = "IDC about " & sType
                            Else
                                ' Any value up to 3 that is not 1 takes this line, including 0.
                                If RecruitList(iCallerList).GetPlayerWants(a + 1) <= 3 Then
                                    sReply = sType & " is not a big concern to me."
                                Else
                                    If RecruitList(iCallerList).GetPlayerWants(a + 1) <= 7 Then
                                        sReply = sType & " is only one of the things I am considering."
                                    Else
                                        ' Example: priority 8 for playing time gives the
                                        ' big-factor line.
                                        If RecruitList(iCallerList).GetPlayerWants(a + 1) <= 9 Then
                                            sReply = sType & " is very important to me. This is a big factor in my decision."
                                        Else
                                            If RecruitList(iCallerList).GetPlayerWants(a + 1) = 10 Then
                                                sReply = "I'm all about " & sType & ". It's #1 to me."
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>" & sReply & "</div>"

                            ' A pitch costs one or two questions at random.
                            UpdateQuestionsLeft(RandomRange(1, 2))

                            ' Resets to 'recruit_ok' so the next press is handled as another pitch
                            ' within the same topic.
                            sType = "recruit_ok"
                        Else
                            If iSubjectList = 3 Then
                                ' illegal recruiting
                                iCharge = 0
                                ' The offer number a comes from the fixed button id: 0 for the
                                ' $1000 offer up to 5 for $35000.
                                If a = 0 Then
                                    ' Works out the chance that the recruit takes an offer. The
                                    ' first term weighs low family wealth and the second weighs
                                    ' low personality, and bigger offers shift the weight toward
                                    ' wealth (30/70 for the first offer, 80/20 for the last). For
                                    ' the first offer with wealth 3 and personality 60, Int(8 / 10
                                    ' * 30) = 24 plus Int(40 / 100 * 70) = 28 gives a charge of
                                    ' 52.
                                    iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 30) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 70)
                                Else
                                    If a = 1 Then
                                        iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 40) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 60)
                                    Else
                                        If a = 2 Then
                                            ' The middle offer weighs wealth and personality
                                            ' equally, 50/50.
                                            iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 50) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 50)
                                        Else
                                            If a = 3 Then
                                                iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 60) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 40)
                                            Else
                                                If a = 4 Then
                                                    iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 70) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 30)
                                                Else
                                                    If a = 5 Then
                                                        ' Example for the $35000 offer, with wealth 3 and
                                                        ' personality 60: Int(8 / 10 * 80) = 64 plus Int(40
                                                        ' / 100 * 20) = 8 gives 72.
                                                        iCharge = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 80) + Int((100 - RecruitList(iCallerList).Personality) / 100 * 20)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Acceptance roll against iCharge.
                                iRoll = RandomRange(1, 100)
                                ' A roll above the charge refuses the offer. Missing by 25 or more
                                ' brings the larger interest penalty, from 2 up to 40 by offer
                                ' size; a closer miss costs 1 up to 10. Either way the exchange
                                ' ends.
                                If iRoll > iCharge Then
                                    ' Example: with a charge of 52, a roll of 90 misses by 38 and
                                    ' brings the larger penalty, while a roll of 60 misses by 8
                                    ' and brings the smaller one.
                                    If iRoll - iCharge >= 25 Then
                                        g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>WTH. I'm not into bribes. Glad I found out about you now.</div>"
                                        If a = 0 Then
                                            ' Interest is changed through the indexed Interest
                                            ' property for this team.
                                            RecruitList(iCallerList).Interest(r) -= 2
                                        Else
                                            If a = 1 Then
                                                RecruitList(iCallerList).Interest(r) -= 4
                                            Else
                                                If a = 2 Then
                                                    RecruitList(iCallerList).Interest(r) -= 10
                                                Else
                                                    If a = 3 Then
                                                        RecruitList(iCallerList).Interest(r) -= 15
                                                    Else
                                                        If a = 4 Then
                                                            RecruitList(iCallerList).Interest(r) -= 25
                                                        Else
                                                            If a = 5 Then
                                                                RecruitList(iCallerList).Interest(r) -= 40
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>SMH. I'm not available to the highest bidder. I don't think you should text again.</div>"
                                        If a = 0 Then
                                            RecruitList(iCallerList).Interest(r) -= 1
                                        Else
                                            If a = 1 Then
                                                RecruitList(iCallerList).Interest(r) -= 2
                                            Else
                                                If a = 2 Then
                                                    RecruitList(iCallerList).Interest(r) -= 4
                                                Else
                                                    If a = 3 Then
                                                        RecruitList(iCallerList).Interest(r) -= 6
                                                    Else
                                                        If a = 4 Then
                                                            RecruitList(iCallerList).Interest(r) -= 8
                                                        Else
                                                            If a = 5 Then
                                                                RecruitList(iCallerList).Interest(r) -= 10
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' A refusal clears the buttons before the call ends.
                                    g_webUI.html("#rcresponsearea") = ""

                                    EndCall(g_webUI)

                                    ' EndCall has already cleared sType; it is set again here.
                                    sType = ""
                                Else
                                    ' On acceptance, the offer tier is recorded, which blocks
                                    ' further offers to this recruit. The team pays the listed
                                    ' price, and interest rises by the price in thousands, e.g. 5
                                    ' for the $5000 offer.
                                    g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Sounds good but you better come through for me if I sign with you.</div>"
                                    ' The tier runs 1 to 6, a plus one.
                                    RecruitList(iCallerList).SetBribes(a + 1, r)
                                    If a = 0 Then
                                        ' The budget was checked when the menu was built; the
                                        ' price is taken here without a new check.
                                        TeamList(r).CurrentBudget -= 1000
                                        RecruitList(iCallerList).Interest(r) += 1
                                    Else
                                        If a = 1 Then
                                            TeamList(r).CurrentBudget -= 2000
                                            RecruitList(iCallerList).Interest(r) += 2
                                        Else
                                            If a = 2 Then
                                                TeamList(r).CurrentBudget -= 5000
                                                RecruitList(iCallerList).Interest(r) += 5
                                            Else
                                                If a = 3 Then
                                                    TeamList(r).CurrentBudget -= 10000
                                                    RecruitList(iCallerList).Interest(r) += 10
                                                Else
                                                    If a = 4 Then
                                                        TeamList(r).CurrentBudget -= 20000
                                                        RecruitList(iCallerList).Interest(r) += 20
                                                    Else
                                                        If a = 5 Then
                                                            TeamList(r).CurrentBudget -= 35000
                                                            RecruitList(iCallerList).Interest(r) += 35
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Accepted: back to the topic menu instead of ending the call.
                                    sType = "recruitinstruct1"

                                    sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                                    sHTML &= "<i class='quote left icon'></i>"
                                    sHTML &= "Just wanted to chat about things"
                                    sHTML &= "</button><br /><br /><br />"

                                    sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                                    sHTML &= "<i class='quote left icon'></i>"
                                    sHTML &= "I'd like to tell you about our school"
                                    sHTML &= "</button><br /><br /><br />"

                                    If League.AllowIllegalRec = True Then
                                        sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                                        sHTML &= "<i class='quote left icon'></i>"
                                        sHTML &= "I thought maybe I could offer you some extra reasons to come play for me"
                                        sHTML &= "</button><br /><br /><br />"
                                        sHTML &= "<button class='ui large labeled red icon button' id='btn-response4rc'>"
                                        sHTML &= "<i class='arrow circle left icon'></i>"
                                        sHTML &= "[stop texting]"
                                        sHTML &= "</button>"
                                    Else
                                        sHTML &= "<button class='ui large labeled red icon button' id='btn-response3rc'>"
                                        sHTML &= "<i class='arrow circle left icon'></i>"
                                        sHTML &= "[stop texting]"
                                        sHTML &= "</button>"
                                    End If

                                    g_webUI.html("#rcresponsearea") = sHTML

                                End If
                                ' Any offer costs two or three questions, accepted or not.
                                UpdateQuestionsLeft(RandomRange(2, 3))
                            End If
                        End If
                    End If
                End If
            Else
                ' Opening with no interest: button 1 bows out for one question, and button 2 tries
                ' to persuade.
                If sType = "recruit_noint" Then
                    ' Bowing out costs one question and ends the exchange.
                    If a = 0 Then
                        g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Thanks. GL to you.</div>"
                        g_webUI.html("#rcresponsearea") = ""
                        UpdateQuestionsLeft(1)
                        EndCall(g_webUI)
                        sType = ""
                    Else
                        ' iCharge is reused as the persuasion roll.
                        iCharge = RandomRange(1, 100)
                        ' Persuasion succeeds on a roll at or under half the recruiting rating
                        ' minus 10; a rating of 70 needs 25 or less. Success adds one interest
                        ' point and opens the normal topic menu.
                        If iCharge <= Int(CoachList(League.CoachLoaded).GetRecruiting(1) * 0.5) - 10 Then
                            ' Uses SetInterest, while the offer handlers use the Interest
                            ' property.
                            RecruitList(iCallerList).SetInterest(RecruitList(iCallerList).GetInterest(r) + 1, r)

                            ' Success costs one to three questions.
                            UpdateQuestionsLeft(RandomRange(1, 3))

                            sType = "recruitinstruct1"

                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Fine. What's up?.</div>"

                            sHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "Just wanted to chat about things"
                            sHTML &= "</button><br /><br /><br />"

                            sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
                            sHTML &= "<i class='quote left icon'></i>"
                            sHTML &= "I'd like to tell you about our school"
                            sHTML &= "</button><br /><br /><br />"

                            If League.AllowIllegalRec = True Then
                                sHTML &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
                                sHTML &= "<i class='quote left icon'></i>"
                                sHTML &= "I thought maybe I could offer you some extra reasons to come play for me"
                                sHTML &= "</button><br /><br /><br />"
                                sHTML &= "<button class='ui large labeled red icon button' id='btn-response4rc'>"
                                sHTML &= "<i class='arrow circle left icon'></i>"
                                sHTML &= "[stop texting]"
                                sHTML &= "</button>"
                            Else
                                sHTML &= "<button class='ui large labeled red icon button' id='btn-response3rc'>"
                                sHTML &= "<i class='arrow circle left icon'></i>"
                                sHTML &= "[stop texting]"
                                sHTML &= "</button>"
                            End If

                            g_webUI.html("#rcresponsearea") = sHTML
                        Else
                            ' Failed persuasion: two or three questions, and the call ends.
                            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>Nah. Lose my number, k?</div>"
                            g_webUI.html("#rcresponsearea") = ""
                            UpdateQuestionsLeft(RandomRange(2, 3))
                            EndCall(g_webUI)
                            sType = ""
                        End If
                    End If
                End If
            End If
        Else
            ' Out of questions: the recruit signs off before the press is handled.
            g_webUI.html("#rccallerresponse") = "<div class='ui big black inverted basic label'>g2g Coach. Later.</div>"
            ' The sign-off clears the buttons; EndCall then clears sType.
            g_webUI.html("#rcresponsearea") = ""
            EndCall(g_webUI)
        End If
    End Sub

    ''' <summary>
    ''' Back button: returns to the topic menu with the same button numbering as ShowText.
    ''' </summary>
    Public Sub loadRCResetRecruitResponse()

        Dim s As String

        ' Back to the topic menu. No question is spent, and iSubjectList is left as it is until
        ' the next topic press sets it.
        sType = "recruitinstruct1"

        s = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1rc'>"
        s &= "<i class='quote left icon'></i>"
        s &= "Just wanted to chat about things"
        s &= "</button><br /><br /><br />"

        s &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response2rc'>"
        s &= "<i class='quote left icon'></i>"
        s &= "I'd like to tell you about our school"
        s &= "</button><br /><br /><br />"

        ' The same numbering rule as ShowText, so each button number keeps its meaning.
        If League.AllowIllegalRec = True Then
            s &= "<button class='ui large labeled ddscb-blue icon button' id='btn-response3rc'>"
            s &= "<i class='quote left icon'></i>"
            s &= "I thought maybe I could offer you some extra reasons to come play for me"
            s &= "</button><br /><br /><br />"
            s &= "<button class='ui large labeled red icon button' id='btn-response4rc'>"
            s &= "<i class='arrow circle left icon'></i>"
            s &= "[stop texting]"
            s &= "</button>"
        Else
            s &= "<button class='ui large labeled red icon button' id='btn-response3rc'>"
            s &= "<i class='arrow circle left icon'></i>"
            s &= "[stop texting]"
            s &= "</button>"
        End If

        g_webUI.html("#rcresponsearea") = s

    End Sub

    ''' <summary>
    ''' Spends iMinus questions from the user's team and redraws the text button. QuestionsLeft is
    ''' not floored at zero here; any value of 0 or less keeps the button disabled.
    ''' </summary>
    Private Sub UpdateQuestionsLeft(iMinus As Integer)

        Dim sHTML As String
        Dim rID As Integer

        ' The user's team, found the same way as in loadRCResponse.
        rID = CoachList(UserLoaded).TeamID

        ' Example: 2 left minus 3 gives -1, which keeps the button disabled.
        TeamList.Item(rID).QuestionsLeft -= iMinus
        ' Uses bHC from the last card refresh rather than checking the coach again.
        If TeamList.Item(rID).QuestionsLeft > 0 And bHC = True Then
            ' Example: 9 questions left shows 45%.
            iTime = Int((TeamList.Item(rID).QuestionsLeft / 20) * 100)

            sHTML = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btn_rctext'>"
            sHTML &= "<i class='mobile alternate icon'></i>"
            sHTML &= "Text Recruit (" & iTime & "% left)"
            sHTML &= "</button>"
            g_webUI.html("#rctext_area") = sHTML
        Else
            sHTML = "<button type='button' class='ui labeled icon fluid ddscb-blue disabled button' id='btn_rctext'>"
            sHTML &= "<i class='mobile alternate icon'></i>"
            sHTML &= "Text Recruit"
            sHTML &= "</button>"

            g_webUI.html("#rctext_area") = sHTML
        End If

    End Sub

    ''' <summary>
    ''' Pauses about a second (101 waits of 10 ms) while Application.DoEvents keeps the window
    ''' pumping. The last reply is therefore visible before the text view closes and the card
    ''' returns.
    ''' </summary>
    Private Sub EndCall(webui As WebUI)

        For i As Integer = 0 To 100
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next

        ' Clears the exchange state, so ShowText is needed to text again.
        sType = ""
        ' The two scripts run in this order: vbNoText first, then vbReturnToRC.
        webui.executeJavaScript("vbNoText()")
        webui.executeJavaScript("vbReturnToRC()")
    End Sub

    ''' <summary>
    ''' Puts the selected recruit in the first free call list slot and shows that slot number as the
    ''' count; slot 12 gives 12/50. A full list changes nothing, including the label.
    ''' </summary>
    Public Function loadRCAddCallList()

        Dim dtRC As New Dictionary(Of String, Object)
        Dim i, rTeam As Integer

        ' Needs a loaded coach, since CoachList.Item(League.CoachLoaded) is read without a check.
        rTeam = CoachList.Item(League.CoachLoaded).TeamID
        ' Preset to 50, though the label is only written when a slot is found.
        i = 50

        For iCnt As Integer = 1 To 50
            If TeamList.Item(rTeam).GetCallList(iCnt) = 0 Then
                ' Stores g_SelectedPID itself, the same value the card compares when choosing Add
                ' or Drop.
                TeamList.Item(rTeam).SetCallList(g_SelectedPID, iCnt)
                i = iCnt
                iCnt = 50
                ' Example: when the first empty slot is 12, the label reads 12/50.
                g_webUI.html("#labCalls") = i & "/50"
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Same for the watch list, without a count label.
    ''' </summary>
    Public Function loadRCAddWatchList()

        Dim dtRC As New Dictionary(Of String, Object)
        Dim rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' First empty slot of 50; a full list changes nothing.
        For iCnt As Integer = 1 To 50
            If TeamList.Item(rTeam).GetWatchList(iCnt) = 0 Then
                TeamList.Item(rTeam).SetWatchList(g_SelectedPID, iCnt)
                iCnt = 50
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Removes the recruit by shifting every later entry one slot left and zeroing slot 50. This
    ''' keeps the list packed from the front for the first-empty searches elsewhere.
    ''' </summary>
    Public Function loadRCRemoveCallList()

        Dim dtRC As New Dictionary(Of String, Object)

        Dim i, r, rTeam As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' Only the first match is removed.
        For i = 1 To 50
            If TeamList.Item(rTeam).GetCallList(i) = g_SelectedPID Then
                ' Example: the list 7, 9, 4, 0 with 9 removed becomes 7, 4, 0, 0, as each later
                ' slot moves one place left.
                For r = i To 49
                    TeamList.Item(rTeam).SetCallList(TeamList.Item(rTeam).GetCallList(r + 1), r)
                Next
                ' Slot 50 has no successor to copy from, so it is zeroed.
                TeamList.Item(rTeam).SetCallList(0, 50)
                i = 50
            End If
        Next

        ' The count is the slot before the first 0; a full list stays at 50.
        r = 50
        ' Recount after the shift: with 7 and 4 left, slot 3 is the first 0 and the label reads
        ' 2/50.
        For i = 1 To 50
            If TeamList.Item(rTeam).GetCallList(i) = 0 Then
                r = i - 1
                i = 50
            End If
        Next

        g_webUI.html("#labCalls") = r & "/50"

        Return Nothing

    End Function

    ''' <summary>
    ''' Same removal for the watch list, with no count label.
    ''' </summary>
    Public Function loadRCRemoveWatchList()

        Dim dtRC As New Dictionary(Of String, Object)
        Dim rTeam, a As Integer

        rTeam = CoachList.Item(League.CoachLoaded).TeamID

        ' A recruit not on the list leaves it unchanged.
        For i As Integer = 1 To 50
            If TeamList.Item(rTeam).GetWatchList(i) = g_SelectedPID Then
                ' The same left shift as the call list.
                For a = i To 49
                    TeamList.Item(rTeam).SetWatchList(TeamList.Item(rTeam).GetWatchList(a + 1), a)
                Next
                TeamList.Item(rTeam).SetWatchList(0, 50)
                i = 50
            End If
        Next

        Return Nothing

    End Function

End Class
