' Writes one HTML player card per player into the save's output folder, drawing on the global
' PlayerList, TeamList, InjuryList, CurrentStatsList and ConferenceList collections and on the
' game database through g_gameDB. For each player that passes the human-team filter, the loop
' first works out the header values: logo, team color, injury or redshirt badge, class and GPA,
' hometown, flag and star ratings. It then opens file number 4 and writes the head section line by
' line. Everything from the colored profile banner down to the career row is gathered into
' sPrintThis and written with a single PrintLine, followed by the footer. The career row comes
' from iCareerTotals, which is reset for each player and fed first by the current season and then
' by saved seasons from the SeasonStats table.
Imports System.CodeDom.Compiler
Imports System.Drawing.Text
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports EVVITO.General_Procedures

Partial Module modHTMLReports
    ''' <summary>
    ''' All parameters are Optional ByRef, so the defaults filled in below are written back into any
    ''' variable the caller passed. sPath is a folder relative to the save folder and must begin and
    ''' end with a backslash, because it is joined directly with the save name and the player's file
    ''' name.
    ''' </summary>
    Sub CreatePlayerReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        ' Reused for three query results in turn: transactions, awards and saved season stats.
        ' Each assignment replaces the previous list.
        Dim list2 As New List(Of Dictionary(Of String, Object))
        '======================================================================================================================
        If sLogo = "" Then sLogo = League.GetLogoPath
        ' The default subfolder puts every card under the save's HTML folder, next to the other
        ' generated reports.
        If sPath = "" Then sPath = "\HTML\"
        If sImage = "" Then sImage = "../../../HTML/images/"

        ' The output folder is created once, before the loop, so that each FileOpen in Output mode
        ' below has an existing directory to write into.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If

        ' Holds the player's TeamID for the header block. A value of 0 or less means no team and
        ' selects the fallback logo and black banner.
        Dim iTeam As Integer
        Dim i As Integer

        ' Reset to True for every player and cleared only by the human-team filter. It decides
        ' whether a file is written at all.
        Dim bOutputPlayer As Boolean
        '----------------------------------

        Dim sLogoPath As String
        ' Collects the page body as one growing string. From the banner onward nothing is written
        ' until the single PrintLine near the end.
        Dim sPrintThis As String

        Dim sTeamName As String
        Dim sPositions As String
        Dim sFlag As String
        Dim sHomeTown As String
        Dim sHighSchool As String
        Dim sStatus As String
        Dim sStars As String
        Dim sPotStars As String
        Dim iRating As Integer
        Dim iPotential As Integer

        Dim sInjuryMsg As String
        Dim iEndMod As Integer
        Dim iScoMod As Integer

        ' Team color as an HTML color string. It is used as the banner background and as the start
        ' of its gradient.
        Dim sPants As String

        ' Holds the player's UniquePID for the transaction and award queries.
        Dim sStat As String

        ' Indexed 1 to 32, so element 0 is unused. Each index equals the column position in the
        ' Career Stats table, counting Season as 0: 2 is G, 3 is GS, 4 is total minutes (its
        ' column shows MPG), 13 is Points, 14 to 15 are FGM/FGA, 17 to 18 are FTM/FTA, 20 to 21
        ' are 3PM/3PA, 23 to 29 are Assists through DQ.
        Dim iCareerTotals(32) As Integer
        Dim iCareerRounded(32) As Integer
        ' Text for the career columns that are averages or percentages (4 to 12, 16, 19 and 22).
        ' The other career cells print iCareerTotals directly.
        Dim sCareerTotals(32) As String

        Dim sEff As String
        Dim sTS As String
        Dim sUPER As String

        Dim iLoop As Integer
        Dim iLoopAwards As Integer

        ' Despite its prefix this is a Boolean. True means the award row is printed; False marks a
        ' coaching award that is dropped.
        Dim iAwardExclude As Boolean


        ' PlayerList is walked from 1 to Count, so it is indexed from 1. Each player who passes
        ' the filter gets a separate file.
        For i = 1 To PlayerList.Count
            '----------------------------------
            'HUMAN TEAM ONLY
            bOutputPlayer = True
            ' When the module flag bDoHumanOnly is set, only players on human-owned teams get a
            ' card. Players with TeamID 0 or below have no team and are skipped.
            If bDoHumanOnly = True Then
                If PlayerList.Item(i).TeamID > 0 Then
                    If TeamList.Item(PlayerList.Item(i).TeamID).HumanOwned = False Then
                        bOutputPlayer = False
                    End If
                Else
                    bOutputPlayer = False
                End If
            End If
            If bOutputPlayer = True Then

                ' The file is named after UniquePID and opened in Output mode, so an existing card
                ' is overwritten. File number 4 is fixed, so it must be closed before the next
                ' player reopens it.
                FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & PlayerList.Item(i).UniquePID & ".html", OpenMode.Output)

                With PlayerList.Item(i)
                    iTeam = .TeamID
                    '-----------------------------------------------
                    'Header info Team
                    If iTeam > 0 Then
                        ' Team logo path is the configured base plus the team's own logo file. The
                        ' color is stored as an OLE value and converted to HTML notation for the
                        ' CSS below.
                        sLogoPath = sLogo & TeamList.Item(iTeam).GetLogoPath()
                        sPants = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
                    Else
                        ' Players without a team get a fixed fallback logo and a black banner.
                        sLogoPath = sLogo & "DDSCB.png"
                        sPants = "#000000"
                    End If
                    ' ColorTranslator.ToHtml can return a color name instead of a hex code. This
                    ' turns the name Black into #000000, so the banner style always gets the hex
                    ' form for black.
                    If sPants = "Black" Then sPants = "#000000"

                    '--------------------------------------------------------------------------------
                    'Injury Information
                    If .InjuryID > 0 Then
                        ' Injured players get a red label. The branches below append the injury
                        ' name, an effectiveness percentage or OUT, the day count and the closing
                        ' div.
                        sInjuryMsg = "<div class='ui red mini label' style='margin-left:20px'><i class='user injured white icon'></i>"
                        ' Injury codes up to 4 go through the effectiveness path. Higher codes go
                        ' through the out-for-season path, which shows OUT for most of the injury.
                        If InjuryList.Item(.InjuryID).InjuryCode <= 4 Then
                            'Injuries
                            If ((.TimeInjured / .InjuryLength) >= 0.5) Or (.TimeInjured > 30) Then
                                ' When TimeInjured is at least half of InjuryLength, or above 30,
                                ' the injury's base effects are shown unchanged as half endurance
                                ' plus half scoring. For example, EffEndurance 80 and EffScoring
                                ' 60 give Int(40) + Int(30) = 70%.
                                sInjuryMsg &= UCase(InjuryList.Item(.InjuryID).GetInjuryName() & " (" & Int(100 * ((InjuryList.Item(.InjuryID).EffEndurance / 100)) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2) & "% - " & .TimeInjured & " days)</div>")
                            Else
                                ' Below the halfway point each effect is scaled linearly toward
                                ' 100: iEndMod = Eff + (100 − Eff) × (L/2 − T)/(L/2). For example,
                                ' with L = 20, T = 5 and EffEndurance 80: 20 × (5/10) = 10, so
                                ' iEndMod is 90. At T = 0 the effect reaches 100.
                                iEndMod = Int((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.InjuryLength / 2 - .TimeInjured) / (.InjuryLength / 2))) + InjuryList.Item(.InjuryID).EffEndurance
                                iScoMod = Int((100 - InjuryList.Item(.InjuryID).EffScoring) * ((.InjuryLength / 2 - .TimeInjured) / (.InjuryLength / 2))) + InjuryList.Item(.InjuryID).EffScoring

                                ' The shown percentage averages the two scaled effects. Continuing
                                ' the example, iEndMod 90 and iScoMod 80 (EffScoring 60) give
                                ' Int(45) + Int(40) = 85%.
                                sInjuryMsg &= UCase(InjuryList.Item(.InjuryID).GetInjuryName() & " (" & Int(100 * (iEndMod / 100) / 2) + Int(iScoMod / 2) & "% - " & .TimeInjured & " days)</div>")
                            End If
                        Else
                            'Out for Season
                            If (.TimeInjured / .InjuryLength) >= 0.1 Then
                                ' For season-ending codes, OUT is shown while TimeInjured is at
                                ' least a tenth of InjuryLength. Below that, the same linear
                                ' scaling as the regular injuries is used.
                                sInjuryMsg &= UCase(InjuryList.Item(.InjuryID).GetInjuryName() & " (OUT - " & .TimeInjured & " days)</div>")
                            Else
                                iEndMod = Int((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.InjuryLength / 2 - .TimeInjured) / (.InjuryLength / 2))) + InjuryList.Item(.InjuryID).EffEndurance
                                iScoMod = Int((100 - InjuryList.Item(.InjuryID).EffScoring) * ((.InjuryLength / 2 - .TimeInjured) / (.InjuryLength / 2))) + InjuryList.Item(.InjuryID).EffScoring

                                sInjuryMsg &= UCase(InjuryList.Item(.InjuryID).GetInjuryName() & " (" & Int(100 * (iEndMod / 100) / 2) + Int(iScoMod / 2) & "% - " & .TimeInjured & " days)</div>")
                            End If
                        End If
                    Else
                        ' The redshirt badge appears only when the player is not injured, so an
                        ' injury label takes its place.
                        If .Redshirt = True Then
                            sInjuryMsg = "<div class='ui white mini label' style='margin-left:20px'><i class='tshirt red icon'></i>REDSHIRTED</div>"
                        Else
                            sInjuryMsg = ""
                        End If
                    End If

                    '--------------------------------------------------------------------------------
                    If .RedshirtUsed = True Then
                        ' ConvertFullYear turns Experience into a class-year text. The (R) mark is
                        ' added once a redshirt year has been used, separate from the current
                        ' Redshirt flag checked above.
                        sStatus = UCase(ConvertFullYear(.Experience)) & "  - (R)"
                    Else
                        sStatus = UCase(ConvertFullYear(.Experience))
                    End If
                    ' GPA is rounded to one decimal, so 3.46 prints as 3.5.
                    sStatus = sStatus & " / " & Format(.GPA, "0.0") & " GPA "

                    '--------------------------------------------------------------------------------
                    'Team name/uniform/position
                    If .TeamID > 0 Then
                        ' Players on a team show jersey number and position. Players with no team
                        ' show the position alone and the team name NONE.
                        sPositions = " #" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position))
                        sTeamName = UCase(TeamList.Item(.TeamID).GetSchoolName & " " & TeamList.Item(.TeamID).GetMascotName)
                    Else
                        sPositions = UCase(ConvertFullPosition(.Position))
                        sTeamName = "NONE"
                    End If

                    '--------------------------------------------------------------------------------
                    'City/State
                    If .Country = 1 Then
                        ' Country 1 shows the high school and a town, state hometown. Any other
                        ' country shows only GetHomeState and leaves the high school blank.
                        sHighSchool = .GetHighSchool()
                        sHomeTown = .GetHomeTown & ", " & .GetHomeState
                    Else
                        sHighSchool = ""
                        sHomeTown = .GetHomeState
                    End If

                    '--------------------------------------------------------------------------------
                    'FlagCode
                    sFlag = GetFlagCode(.PlayerID, 1)

                    '--------------------------------------------------------------------------------
                    'stars
                    If .GetScoring(3) > 0 Then
                        ' Ratings are computed only when GetScoring(3) is positive. Otherwise both
                        ' star rows are built from 0.
                        iRating = GetRating(.PlayerID)
                        iPotential = GetRatingPot(.PlayerID)
                        ' Potential is raised to at least the current rating, so the potential
                        ' stars never show fewer than the current stars.
                        If iRating > iPotential Then iPotential = iRating

                    Else
                        iRating = 0
                        iPotential = 0

                    End If

                    ' Current stars are drawn in white and potential stars in an off-white, for
                    ' contrast on the colored banner.
                    sStars = GetPCRatingStarCodeMed(iRating, "#FFFFFF")
                    sPotStars = GetPCRatingStarCodeMed(iPotential, "#F8F8F8")

                End With 'PlayerList

                ' The head section is written one PrintLine at a time, and each call ends its own
                ' output line.
                sPrintThis = "<html>"
                PrintLine(4, sPrintThis)
                sPrintThis = "<head>"
                PrintLine(4, sPrintThis)

                ' The page loads jQuery and the Fomantic UI stylesheet and script from public
                ' CDNs. Class names used below, such as ui grid, ui statistic and ui table, get
                ' their layout from that stylesheet.
                sPrintThis = "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>"
                PrintLine(4, sPrintThis)
                sPrintThis = "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>"
                PrintLine(4, sPrintThis)
                sPrintThis = "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>"
                PrintLine(4, sPrintThis)

                sPrintThis = "<meta name='viewport' content='width=device-width, initial-scale=1.0'>"
                PrintLine(4, sPrintThis)

                ' This root-relative stylesheet resolves against the web server that hosts the
                ' page, not against the save folder.
                sPrintThis = "<link rel ='stylesheet' href='/styles/custom.css'>"
                PrintLine(4, sPrintThis)

                sPrintThis = "<title> Player Card - " & PlayerList.Item(i).GetFirstName & " " & PlayerList.Item(i).GetLastName & "</title>"
                PrintLine(4, sPrintThis)

                sPrintThis = "<style>"
                PrintLine(4, sPrintThis)

                ' Link colors are overridden here for links inside inserted content such as
                ' transaction text or the custom header.
                sPrintThis = "a:link, a:visited {color:#333333; !important;}"
                PrintLine(4, sPrintThis)
                sPrintThis = "a:hover {color:#999999; !important;}"
                PrintLine(4, sPrintThis)

                sPrintThis = "</style>"
                PrintLine(4, sPrintThis)


                sPrintThis = "</head>"
                PrintLine(4, sPrintThis)
                sPrintThis = "<body style='background-color:#F6F6F6'>"
                PrintLine(4, sPrintThis)
                sPrintThis = "<font face='Roboto'>"
                PrintLine(4, sPrintThis)

                '--------------------------------------------------------------------------------
                'custom header info if it exists
                If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then
                    fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")
                    sPrintThis = fileReader
                    PrintLine(4, sPrintThis)

                End If

                ' This white outer container is closed by the div printed just before the closing
                ' body tag.
                sPrintThis = "<div class='ui column' style='width:100%; background-color:white'>"
                PrintLine(4, sPrintThis)

                '--------------------------------------------------------------------------------
                'Personal Profile & Roster Info
                sPrintThis = "<div style='width:100%; background-color:" & sPants & "; background-image: linear-gradient(to bottom, " & sPants & " , rgba(0,0,0,0.5));'>"
                sPrintThis = sPrintThis & "<div class='ui five column grid'>"
                sPrintThis = sPrintThis & "<div class='ui column' style='width:12%'>"
                sPrintThis = sPrintThis & "<image src='" & sLogoPath & "' style='height:auto; width:100%; max-width:200px';>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='ui column' style='width:29%'>"
                sPrintThis = sPrintThis & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase(PlayerList.Item(i).GetFirstName()) & " </p>"
                ' Last names of up to 13 characters use 50px text. Longer names drop to 45px and
                ' shift the margin from −70px to −67px, so they still sit close under the first
                ' name.
                If PlayerList.Item(i).GetLastName().Length <= 13 Then
                    sPrintThis = sPrintThis & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase(PlayerList.Item(i).GetLastName()) & "</b></p>"
                Else
                    sPrintThis = sPrintThis & "<p style='font-family:Oswald; font-size:45px; color:#FFFFFF; margin-top:-67px'><b>" & UCase(PlayerList.Item(i).GetLastName()) & "</b></p>"
                End If
                ' The small logo, team name, position and flag sit in one header line under the
                ' name. The injury or redshirt badge follows below it.
                sPrintThis = sPrintThis & "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & sLogoPath & "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & sTeamName & " - " & sPositions & "&nbsp;&nbsp;" & sFlag & "</div></div>"
                sPrintThis = sPrintThis & "<div style='margin-top:-15px;'>" & sInjuryMsg & "</div>"
                sPrintThis = sPrintThis & "</div>"
                ' The profile list shows height/weight, age, hometown, high school and the
                ' scholarship or walk-on status combined with the class/GPA text.
                sPrintThis = sPrintThis & "<div class='ui column' style='width:13%; margin-top:10px'>"
                sPrintThis = sPrintThis & "<div class ='ui list' style='color:white'>"
                sPrintThis = sPrintThis & "<div class='item'>"
                sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='ruler white icon'></i>HEIGHT / WEIGHT</div>"
                sPrintThis = sPrintThis & PlayerList.Item(i).GetDisplayHeight & " / " & PlayerList.Item(i).Weight & " LBS"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='item'>"
                sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
                sPrintThis = sPrintThis & PlayerList.Item(i).Age & " YEARS OLD"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='item'>"
                sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='map marker alternate white icon'></i>FROM</div>"
                sPrintThis = sPrintThis & UCase(sHomeTown)
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='item'>"
                sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='school white icon'></i>HIGH SCHOOL</div>"
                sPrintThis = sPrintThis & UCase(sHighSchool)
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='item'>"
                ' Scholarship players get a graduation-cap header and others a walk-on header.
                ' Both are followed by the same status text.
                If PlayerList.Item(i).Scholarship = True Then
                    sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='graduation cap white icon'></i>SCHOLARSHIP</div>"
                Else
                    sPrintThis = sPrintThis & "<div class='header' style='color:white'><i class='walking white icon'></i>WALKON</div>"
                End If
                sPrintThis = sPrintThis & sStatus
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='ui column' style='width:11%'>"
                sPrintThis = sPrintThis & "<div style='margin-top:50px; color:white'>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='ui column' style='width:35%; margin-top:60px'>"
                sPrintThis = sPrintThis & "<div class='ui five column grid'>"
                sPrintThis = sPrintThis & "<div class='ui column'>"
                sPrintThis = sPrintThis & "<div class='ui small statistic'>"
                sPrintThis = sPrintThis & "<div class='value' style='color:#FFFFFF'>"
                ' The five banner statistics (PPG, APG, RPG, BPG, SPG) are read from
                ' CurrentStatsList at the player's list position i and rounded to one decimal.
                sPrintThis = sPrintThis & Format(CurrentStatsList.Item(i).PPG, "0.0")
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='label' style='color:#F8F8F8'>"
                sPrintThis = sPrintThis & "Points<br />"
                sPrintThis = sPrintThis & "Per Game"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='ui column'>"
                sPrintThis = sPrintThis & "<div class='ui small statistic'>"
                sPrintThis = sPrintThis & "<div class='value' style='color:#FFFFFF'>"
                sPrintThis = sPrintThis & Format(CurrentStatsList.Item(i).APG, "0.0")
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='label' style='color:#F8F8F8'>"
                sPrintThis = sPrintThis & "Assists<br />"
                sPrintThis = sPrintThis & "Per Game"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='ui column'>"
                sPrintThis = sPrintThis & "<div class='ui small statistic'>"
                sPrintThis = sPrintThis & "<div class='value' style='color:#FFFFFF'>"
                sPrintThis = sPrintThis & Format(CurrentStatsList.Item(i).RPG, "0.0")
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='label' style='color:#F8F8F8'>"
                sPrintThis = sPrintThis & "Rebounds<br />"
                sPrintThis = sPrintThis & "Per Game"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"

                sPrintThis = sPrintThis & "<div class='ui column'>"
                sPrintThis = sPrintThis & "<div class='ui small statistic'>"
                sPrintThis = sPrintThis & "<div class='value' style='color:#FFFFFF'>"
                sPrintThis = sPrintThis & Format(CurrentStatsList.Item(i).BPG, "0.0")
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='label' style='color:#F8F8F8'>"
                sPrintThis = sPrintThis & "Blocks<br />"
                sPrintThis = sPrintThis & "Per Game"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"

                sPrintThis = sPrintThis & "<div class='ui column'>"
                sPrintThis = sPrintThis & "<div class='ui small statistic'>"
                sPrintThis = sPrintThis & "<div class='value' style='color:#FFFFFF'>"
                sPrintThis = sPrintThis & Format(CurrentStatsList.Item(i).SPG, "0.0")
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "<div class='label' style='color:#F8F8F8'>"
                sPrintThis = sPrintThis & "Steals<br />"
                sPrintThis = sPrintThis & "Per Game"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div>"

                ' These closes end the five-statistic grid and its column, then the banner grid
                ' and the banner itself. The br adds space before the three-column section.
                sPrintThis = sPrintThis & "</div>" '5 grid
                sPrintThis = sPrintThis & "</div>" 'stats

                sPrintThis = sPrintThis & "</div>"
                sPrintThis = sPrintThis & "</div><br>"

                '--------------------------------------------------------------------------------
                'Career Bests
                sPrintThis = sPrintThis & "<div class='ui stackable three column grid'>"
                sPrintThis = sPrintThis & "<div class='column'>"
                sPrintThis = sPrintThis & "<h5 class='ui header'><i class='award icon'></i><div class='content'>Career Bests</div></h5>"
                sPrintThis = sPrintThis & "<div class='ui bulleted list'>"
                ' Single-game highs come from the player record. Double and triple doubles are
                ' read from CurrentStatsList by PlayerID.
                sPrintThis = sPrintThis & "<div class='item'><b>Points : </b>" & PlayerList.Item(i).HighPoints & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Assists : </b>" & PlayerList.Item(i).HighAssists & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Rebounds : </b>" & PlayerList.Item(i).HighRebounds & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Blocks : </b>" & PlayerList.Item(i).HighBlocks & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Steals : </b>" & PlayerList.Item(i).HighSteals & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Double Doubles : </b>" & CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DoubleDoubles & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Triple Doubles : </b>" & CurrentStatsList.Item(PlayerList.Item(i).PlayerID).TripleDoubles & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Player of the Game : </b>" & PlayerList.Item(i).PlayerOfGame & "</div>"
                sPrintThis = sPrintThis & "<div class='item'><b>Player of the Week : </b>" & PlayerList.Item(i).PlayerOfWeek & "</div>"
                ' Player of the Month and Rookie of the Month counts are added together into one
                ' number.
                sPrintThis = sPrintThis & "<div class='item'><b>Player of the Month : </b>" & PlayerList.Item(i).PlayerOfMonth + PlayerList.Item(i).RookieOfMonth & "</div>"
                sPrintThis = sPrintThis & "</div>" 'end styled Div
                sPrintThis = sPrintThis & "</div>" 'end first column

                '--------------------------------------------------------------------------------
                'TRANSACTION HISTORY
                sPrintThis = sPrintThis & "<div class='column'>"
                sPrintThis = sPrintThis & "<h5 class='ui header'><i class='portrait icon'></i><div class='content'>Transaction History</div></h5>"
                sPrintThis = sPrintThis & "<table class='ui selectable basic table' style='width: 100%;'>"

                ' UniquePID is the key for both database lookups below. It is the same id used in
                ' the file name.
                sStat = PlayerList.Item(i).UniquePID
                sPrintThis = sPrintThis & "<thead><tr><th></th></tr></thead>"
                sPrintThis = sPrintThis & "<tbody>"
                ' Single quotes in the id are doubled so the value stays inside the SQL string
                ' literal. Rows come newest first, by Season and then Day, and the transaction
                ' text is inserted into the cell unchanged.
                list2 = g_gameDB.loadDataListSQL("SELECT [Transaction] FROM Transactions Where PlayerID = '" & Replace(sStat, "'", "''") & "' ORDER BY Season DESC, Day DESC")
                For Each row In list2
                    sPrintThis = sPrintThis & "<tr><td>" & row("Transaction") & "</td></tr>"
                Next row
                sPrintThis = sPrintThis & "</tbody>"

                sPrintThis = sPrintThis & "</table>"
                sPrintThis = sPrintThis & "</div>" 'end transactions

                '--------------------------------------------------------------------------------
                '                AWARDS
                sPrintThis = sPrintThis & "<div class='column'>"
                sPrintThis = sPrintThis & "<h5 class='ui header'><i class='trophy icon'></i><div class='content'>Career Awards</div></h5>"
                sPrintThis = sPrintThis & "<table class='ui selectable basic table' style='width: 100%;'>"

                ' The award query also uses UniquePID and lists seasons newest first. PlayerName
                ' is selected but not printed.
                sStat = PlayerList.Item(i).UniquePID
                sPrintThis = sPrintThis & "<thead><tr><th></th></tr></thead>"
                sPrintThis = sPrintThis & "<tbody>"
                list2 = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & Replace(sStat, "'", "''") & "' ORDER BY Season Desc")
                For Each row In list2
                    '---------------------------
                    'Coaching awards are not player specific
                    '---------------------------
                    iAwardExclude = True
                    ' The check compares the exact text WS Coach of the Year, then each
                    ' conference's abbreviation followed by Coach of the Year. For example, an
                    ' abbreviation XYZ removes XYZ Coach of the Year. Any other spelling is still
                    ' printed.
                    If row("AwardName") = "WS Coach of the Year" Then
                        iAwardExclude = False
                    Else
                        For iLoopAwards = 1 To ConferenceList.Count
                            If row("AwardName") = ConferenceList.Item(iLoopAwards).GetConfAbbrev & " Coach of the Year" Then
                                iAwardExclude = False
                            End If
                        Next iLoopAwards
                    End If

                    If iAwardExclude = True Then
                        ' Kept awards print as season, a dash and then the award name.
                        sPrintThis = sPrintThis & "<tr><td>" & row("Season") & " - " & row("AwardName") & "</td></tr>"
                    End If
                Next row
                sPrintThis = sPrintThis & "</tbody>"

                sPrintThis = sPrintThis & "</table>"
                sPrintThis = sPrintThis & "</div>"
                ' This closes the three-column grid, so the career table below spans the full
                ' width.
                sPrintThis = sPrintThis & "</div>"

                '--------------------------------------------------------------------------------
                'Career Stats
                sPrintThis = sPrintThis & "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Career Stats</div></h5>"
                sPrintThis = sPrintThis & "<table class='ui selectable basic table' style='width: 100%;'>"
                ' The table has 33 columns, Season at position 0 through EFF at position 32,
                ' matching the indexes of iCareerTotals and sCareerTotals. The PER column is
                ' filled from sEff and the EFF column from sUPER.
                sPrintThis = sPrintThis & "<thead><tr><th>Season</th><th>Team</th><th>G</th><th>GS</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>DRPG</th><th>ORPG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>Points</th><th>FGM</th><th>FGA</th><th>FG%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>Assists</th><th>DRebs</th><th>ORebs</th><th>Steals</th><th>Blocks</th><th>TOs</th><th>DQ</th><th>PER</th><th>TS%</th><th>EFF</th></tr></thead>"
                sPrintThis = sPrintThis & "<tbody>"

                ' The arrays are declared outside the player loop, so they must be zeroed here.
                ' Otherwise one player's totals would carry into the next player's career row.
                For iLoop = 1 To 32
                    iCareerTotals(iLoop) = 0
                    iCareerRounded(iLoop) = 0
                Next iLoop

                '--------------------------------------------------------------------------------
                'Current Stats


                If League.GameDate >= 197 Then

                    ' The current-season row and its share of the totals are added only when
                    ' League.GameDate is at least 197. Otherwise the career row is built from
                    ' saved seasons alone.
                    With CurrentStatsList.Item(PlayerList.Item(i).PlayerID)


                        ' The per-minute rating is shown as 0.0 when the player has no FGA, FTA,
                        ' Assists or Turnovers. It shows N/A unless Minutes is above 500 or
                        ' Minutes per game is at least 6.1. For example, 100 minutes over 20 games
                        ' is 5.0 a game, which gives N/A.
                        If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                            If .Minutes > 500 Or .Minutes / .G >= 6.1 Then
                                ' The rating is a weighted sum divided by minutes. Makes, steals,
                                ' threes, blocks, rebounds and assists add. Fouls, missed free
                                ' throws, missed field goals and turnovers subtract. The
                                ' saved-season and career versions below subtract Minutes × 0.1 ×
                                ' 17.174 where this one uses Fouls × 17.174.
                                sEff = Format((.FGM * 85.91 + .Steals * 53.897 + .FG3PM * 51.757 + .FTM * 46.845 + .Blocks * 39.19 + .ORebs * 39.19 + .DRebs * 14.707 + .Assists * 34.677 - (.Fouls * 17.174) - (.FTA - .FTM) * 20.091 - (.FGA - .FGM) * 39.19 - .Turnovers * 53.897) * (1 / (.Minutes)), "0.0")
                            Else
                                sEff = "N/A"
                            End If
                        Else
                            sEff = "0.0"
                        End If

                        If .G > 0 Then
                            ' This value is (Points + Assists + rebounds + Steals + Blocks −
                            ' missed FG − missed FT − Turnovers) / G. For example, 345 positive
                            ' minus 100 + 10 + 35 gives 200; over 20 games that is 10.0.
                            sUPER = Format((.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers) / (.G), "0.0")

                        Else
                            sUPER = "0.0"
                        End If

                        Dim sTurn As String = .Turnovers
                        If .FGA > 0 Or .FTA > 0 Then
                            ' True shooting is Points / (2 × (FGA + 0.44 × FTA)). For example, 200
                            ' points with FGA 180 and FTA 50 is 200 / 404, printed as .495,
                            ' because the .000 format drops the leading zero.
                            sTS = Format(.Points / (2 * (.FGA + (.FTA * 0.44))), ".000")

                        Else
                            sTS = ".000"
                        End If

                        ' The current season's Team cell shows the save name followed by Season,
                        ' not a team abbreviation. Its Season cell is League.SeasonID.
                        sPrintThis = sPrintThis & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") _
                                        & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") _
                                        & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") _
                                        & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM _
                                        & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM _
                                        & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM _
                                        & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists _
                                        & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals _
                                        & "</td><td>" & .Blocks & "</td><td>" & sTurn & "</td><td>" & .DQ _
                                        & "</td><td>" & sEff & "</td><td>" & sTS & "</td><td>" & sUPER & "</td></tr>"   '## SEASON '##


                        ' Only counting stats are added to the totals. Index 4 collects total
                        ' minutes, and career averages are derived from these sums later.
                        iCareerTotals(2) = iCareerTotals(2) + .G
                        iCareerTotals(3) = iCareerTotals(3) + .GS
                        iCareerTotals(4) = iCareerTotals(4) + .Minutes
                        iCareerTotals(13) = iCareerTotals(13) + .Points
                        iCareerTotals(14) = iCareerTotals(14) + .FGM
                        iCareerTotals(15) = iCareerTotals(15) + .FGA
                        iCareerTotals(17) = iCareerTotals(17) + .FTM
                        iCareerTotals(18) = iCareerTotals(18) + .FTA
                        iCareerTotals(20) = iCareerTotals(20) + .FG3PM
                        iCareerTotals(21) = iCareerTotals(21) + .FG3PA
                        iCareerTotals(23) = iCareerTotals(23) + .Assists
                        iCareerTotals(24) = iCareerTotals(24) + .DRebs
                        iCareerTotals(25) = iCareerTotals(25) + .ORebs
                        iCareerTotals(26) = iCareerTotals(26) + .Steals
                        iCareerTotals(27) = iCareerTotals(27) + .Blocks
                        iCareerTotals(28) = iCareerTotals(28) + .Turnovers
                        iCareerTotals(29) = iCareerTotals(29) + .DQ
                    End With
                End If

                'Saved seasons

                list2 = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats Where PlayerID = '" & Replace(PlayerList.Item(i).UniquePID, "'", "''") & "' ORDER BY SeasonID Desc, Key Desc")
                ' Saved seasons are listed newest first, then by Key descending within a season.
                ' Rows whose Team is FA are neither printed nor added to the totals.
                For Each row In list2
                    If row("Team") <> "FA" Then
                        If row("FGA") > 0 Or
                            row("FTA") > 0 Or
                            row("Assists") > 0 Or
                            row("Turnovers") > 0 Then
                            ' Saved rows use the same N/A and 0.0 rules as the current season. The
                            ' fouls term is replaced by Minutes × 0.1 × 17.174.
                            If row("Minutes") > 500 Or row("Minutes") / row("G") >= 6.1 Then
                                sEff = Format(((row("FGM") * 85.91 + row("Steals") * 53.897 + row("FG3PM") * 51.757 + row("FTM") * 46.845 + row("Blocks") * 39.19 + row("ORebs") * 39.19 + row("DRebs") * 14.707 + row("Assists") * 34.677 - (row("Minutes") * 0.1 * 17.174) - (row("FTA") - row("FTM")) * 20.091 - (row("FGA") - row("FGM")) * 39.19 - row("Turnovers") * 53.897) * (1 / (row("Minutes")))), "0.0")
                            Else
                                sEff = "N/A"
                            End If
                        Else
                            sEff = "0.0"
                        End If

                        If row("G") > 0 Then
                            ' CDbl makes the numerator a Double before dividing by G, so the
                            ' one-decimal result keeps its fraction.
                            sUPER = Format(CDbl(row("Points") + row("Assists") + row("DRebs") + row("ORebs") + row("Steals") + row("Blocks") - (row("FGA") - row("FGM")) - (row("FTA") - row("FTM")) - row("Turnovers")) / row("G"), "0.0")
                        Else
                            sUPER = "0.0"
                        End If

                        If row("FGA") > 0 Or row("FTA") > 0 Then
                            sTS = Format(row("Points") / (2 * (row("FGA") + (row("FTA") * 0.44))), ".000")
                        Else
                            sTS = ".000"
                        End If

                        sPrintThis = sPrintThis & "<tr><td>" & row("SeasonID") & "</td><td>" & row("Team") & "</td><td>" & row("G") & "</td><td>" & row("GS") & "</td><td>" & Format(row("MPG"), "0.0") _
                            & "</td><td>" & Format(row("PPG"), "0.0") & "</td><td>" & Format(row("APG"), "0.0") & "</td><td>" & Format(row("RPG"), "0.0") _
                            & "</td><td>" & Format(row("DRPG"), "0.0") & "</td><td>" & Format(row("ORPG"), "0.0") & "</td><td>" & Format(row("SPG"), "0.0") _
                            & "</td><td>" & Format(row("BPG"), "0.0") & "</td><td>" & Format(row("TOPG"), "0.0") & "</td><td>" & row("Points") _
                            & "</td><td>" & row("FGM") & "</td><td>" & row("FGA") & "</td><td>" & Format(row("FGPct"), ".000") _
                            & "</td><td>" & row("FTM") & "</td><td>" & row("FTA") & "</td><td>" & Format(row("FTPct"), ".000") _
                            & "</td><td>" & row("FG3PM") & "</td><td>" & row("FG3PA") & "</td><td>" & Format(row("FG3PPct"), ".000") _
                                & "</td><td>" & row("Assists") & "</td><td>" & row("DRebs") & "</td><td>" & row("ORebs") & "</td><td>" & row("Steals") _
                                & "</td><td>" & row("Blocks") & "</td><td>" & row("Turnovers") & "</td><td>" & row("DQ") _
                                & "</td><td>" & sEff & "</td><td>" & sTS & "</td><td>" & sUPER & "</td></tr>"

                        ' Rows for the current League.SeasonID are printed but left out of the
                        ' totals. The current season reaches the totals only through the
                        ' CurrentStatsList block above.
                        If row("SeasonID") <> League.SeasonID Then
                            iCareerTotals(2) = iCareerTotals(2) + row("G")
                            iCareerTotals(3) = iCareerTotals(3) + row("GS")
                            iCareerTotals(4) = iCareerTotals(4) + row("Minutes")
                            iCareerTotals(13) = iCareerTotals(13) + row("Points")
                            iCareerTotals(14) = iCareerTotals(14) + row("FGM")
                            iCareerTotals(15) = iCareerTotals(15) + row("FGA")
                            iCareerTotals(17) = iCareerTotals(17) + row("FTM")
                            iCareerTotals(18) = iCareerTotals(18) + row("FTA")
                            iCareerTotals(20) = iCareerTotals(20) + row("FG3PM")
                            iCareerTotals(21) = iCareerTotals(21) + row("FG3PA")
                            iCareerTotals(23) = iCareerTotals(23) + row("Assists")
                            iCareerTotals(24) = iCareerTotals(24) + row("DRebs")
                            iCareerTotals(25) = iCareerTotals(25) + row("ORebs")
                            iCareerTotals(26) = iCareerTotals(26) + row("Steals")
                            iCareerTotals(27) = iCareerTotals(27) + row("Blocks")
                            iCareerTotals(28) = iCareerTotals(28) + row("Turnovers")
                            iCareerTotals(29) = iCareerTotals(29) + row("DQ")
                        End If
                    End If
                Next row

                ' The career rating uses the same gates as the season rows, applied to the summed
                ' totals. Index 4 (total minutes) is both the eligibility test and the divisor.
                If iCareerTotals(15) > 0 Or
                    iCareerTotals(18) > 0 Or
                    iCareerTotals(23) > 0 Or
                    iCareerTotals(28) > 0 Then

                    If iCareerTotals(4) > 500 Or (iCareerTotals(4) / iCareerTotals(2)) >= 6.1 Then
                        sEff = Format(((iCareerTotals(14) * 85.91 + iCareerTotals(26) * 53.897 + iCareerTotals(20) * 51.757 + iCareerTotals(17) * 46.845 + iCareerTotals(27) * 39.19 + iCareerTotals(25) * 39.19 + iCareerTotals(24) * 14.707 + iCareerTotals(23) * 34.677 - ((iCareerTotals(4) * 0.1) * 17.174) - (iCareerTotals(18) - iCareerTotals(17)) * 20.091 - (iCareerTotals(15) - iCareerTotals(14)) * 39.19 - iCareerTotals(28) * 53.897) * (1 / (iCareerTotals(4)))), "0.0")
                    Else
                        sEff = "N/A"
                    End If
                Else
                    sEff = "0.0"
                End If

                If iCareerTotals(2) > 0 Then
                    ' The career value divides the combined positive minus negative sum by total
                    ' games (index 2), not by seasons.
                    sUPER = Format((iCareerTotals(13) + iCareerTotals(23) + iCareerTotals(24) + iCareerTotals(25) + iCareerTotals(26) + iCareerTotals(27) - (iCareerTotals(15) - iCareerTotals(14)) - (iCareerTotals(18) - iCareerTotals(17)) - iCareerTotals(28)) / iCareerTotals(2), "0.0")
                Else
                    sUPER = "0.0"
                End If

                If iCareerTotals(15) > 0 Or iCareerTotals(18) > 0 Then
                    ' Career true shooting applies the season formula to summed points, FGA and
                    ' FTA.
                    sTS = Format(iCareerTotals(13) / (2 * (iCareerTotals(15) + (iCareerTotals(18) * 0.44))), ".000")
                Else
                    sTS = ".000"
                End If

                If iCareerTotals(2) > 0 Then
                    ' Career per-game averages divide each total by total games. For example, 1200
                    ' minutes over 40 games gives 30.0 MPG, and RPG adds defensive and offensive
                    ' rebounds before dividing.
                    sCareerTotals(4) = Format(iCareerTotals(4) / iCareerTotals(2), "0.0")
                    sCareerTotals(5) = Format(iCareerTotals(13) / iCareerTotals(2), "0.0")
                    sCareerTotals(6) = Format(iCareerTotals(23) / iCareerTotals(2), "0.0")
                    sCareerTotals(7) = Format((iCareerTotals(24) + iCareerTotals(25)) / iCareerTotals(2), "0.0")
                    sCareerTotals(8) = Format(iCareerTotals(24) / iCareerTotals(2), "0.0")
                    sCareerTotals(9) = Format(iCareerTotals(25) / iCareerTotals(2), "0.0")
                    sCareerTotals(10) = Format(iCareerTotals(26) / iCareerTotals(2), "0.0")
                    sCareerTotals(11) = Format(iCareerTotals(27) / iCareerTotals(2), "0.0")
                    sCareerTotals(12) = Format(iCareerTotals(28) / iCareerTotals(2), "0.0")

                    ' Each percentage is guarded on its own attempts total, so a player with games
                    ' but no three-point attempts shows .000.
                    If iCareerTotals(15) > 0 Then
                        sCareerTotals(16) = Format(iCareerTotals(14) / iCareerTotals(15), ".000")
                    Else
                        sCareerTotals(16) = ".000"
                    End If
                    If iCareerTotals(18) > 0 Then
                        sCareerTotals(19) = Format(iCareerTotals(17) / iCareerTotals(18), ".000")
                    Else
                        sCareerTotals(19) = ".000"
                    End If
                    If iCareerTotals(21) > 0 Then
                        sCareerTotals(22) = Format(iCareerTotals(20) / iCareerTotals(21), ".000")
                    Else
                        sCareerTotals(22) = ".000"
                    End If
                Else
                    ' With no games, every average and percentage cell gets a fixed zero text, so
                    ' the career row never divides by zero here.
                    sCareerTotals(4) = "0.0"
                    sCareerTotals(5) = "0.0"
                    sCareerTotals(6) = "0.0"
                    sCareerTotals(7) = "0.0"
                    sCareerTotals(8) = "0.0"
                    sCareerTotals(9) = "0.0"
                    sCareerTotals(10) = "0.0"
                    sCareerTotals(11) = "0.0"
                    sCareerTotals(12) = "0.0"
                    sCareerTotals(16) = ".000"
                    sCareerTotals(19) = ".000"
                    sCareerTotals(22) = ".000"
                End If


                ' The career row leaves the Team cell empty. Count columns come from iCareerTotals
                ' and average or percentage columns from sCareerTotals.
                sPrintThis = sPrintThis & "<tr><td>" & "CAREER" & "</td><td>" _
                                & "</td><td>" & iCareerTotals(2) & "</td><td>" & iCareerTotals(3) _
                                & "</td><td>" & sCareerTotals(4) & "</td><td>" & sCareerTotals(5) _
                                & "</td><td>" & sCareerTotals(6) & "</td><td>" & sCareerTotals(7) _
                                & "</td><td>" & sCareerTotals(8) & "</td><td>" & sCareerTotals(9) _
                                & "</td><td>" & sCareerTotals(10) & "</td><td>" & sCareerTotals(11) _
                                & "</td><td>" & sCareerTotals(12) & "</td><td>" & iCareerTotals(13) _
                                & "</td><td>" & iCareerTotals(14) & "</td><td>" & iCareerTotals(15) _
                                & "</td><td>" & sCareerTotals(16) & "</td><td>" & iCareerTotals(17) _
                                & "</td><td>" & iCareerTotals(18) & "</td><td>" & sCareerTotals(19) _
                                & "</td><td>" & iCareerTotals(20) & "</td><td>" & iCareerTotals(21) _
                                & "</td><td>" & sCareerTotals(22) & "</td><td>" & iCareerTotals(23) _
                                & "</td><td>" & iCareerTotals(24) & "</td><td>" & iCareerTotals(25) _
                                & "</td><td>" & iCareerTotals(26) & "</td><td>" & iCareerTotals(27) _
                                & "</td><td>" & iCareerTotals(28) & "</td><td>" & iCareerTotals(29) _
                                    & "</td><td>" & sEff & "</td><td>" & sTS & "</td><td>" & sUPER & "</td></tr>" '## CAREER '##

                ' This single call writes everything built since the banner, from the profile
                ' through the career row.
                PrintLine(4, sPrintThis)
                ' The footer is a one-row credit table, printed line by line after the body
                ' content.
                PrintLine(4, "<br><table width='100%'>")
                PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northpeak Games' href='http://www.northpeakgames.example'>http: //www.northpeakgames.example</a></td></tr>")
                PrintLine(4, "</table>")
                ' This closes the white container opened before the banner, so the page's div
                ' nesting is balanced before the closing body tag.
                PrintLine(4, "</div>") 'container div end
                PrintLine(4)
                PrintLine(4, "</body>")
                PrintLine(4)
                PrintLine(4, "</html>")

                '---------------------------------------------------------------------------------

                FileClose(4)

            End If

        Next i

    End Sub

End Module
