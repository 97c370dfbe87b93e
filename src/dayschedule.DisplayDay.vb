' Renders one day's schedule page for a chosen conference or ranked-team view. It fills up to
' sixteen game card slots and an optional strip of the previous day's scores. A first pass over
' the day's schedule picks which game numbers to show and stores them in iGames. A second pass
' walks the same schedule in the same order, matches entries against iGames and writes card HTML
' into the elements gamegrid1 to gamegrid16. Along the way it sets PlayWatch on unfinished games,
' and when the current day is shown in sim mode with every game scored, it ends the sim day and
' reloads the page.
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Reads iConf and iDate from the client payload and pushes HTML for each slot through webui.
    ''' It returns a dictionary whose single key, playsim, holds the computed sim mode.
    ''' </summary>
    Public Function loadDisplayDay(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim iGame As Integer
        Dim iCounter As Integer
        Dim k As Integer
        Dim jRow As Integer
        Dim sGameType As String
        Dim sOwnedClass As String
        Dim iPlaySimBut As Boolean
        Dim bIsComplete As Boolean
        Dim sVisitorRecord As String
        Dim sHomeRecord As String
        Dim bGameIsOwned As Boolean
        Dim sVisitorTeam As String
        Dim sHomeTeam As String
        Dim sTournamentLogo As String
        Dim sCardDivID As String


        'Build a return json object
        Dim rtnobject As New Dictionary(Of String, Object)()

        ' Both values are stored in variables declared outside this method, so other code that
        ' reads ConferenceLoaded or intDay4Sim sees the conference and day last requested here.
        ConferenceLoaded = HelperLib.getValueFromJSDataObject(jsonObj, "iConf")
        intDay4Sim = HelperLib.getValueFromJSDataObject(jsonObj, "iDate")

        Call ShowLeagueBanner(ConferenceLoaded, " Daily Schedule")

        Dim sSimType As Boolean

        ' Sim mode needs the requested day to equal intCurrentDay and to lie inside 1 to 142, the
        ' range the schedule loops below index. Browsing day 50 while day 40 is current gives
        ' read-only cards.
        If intDay4Sim <> intCurrentDay Or intDay4Sim > 142 Or intDay4Sim < 1 Then
            sSimType = False
        Else
            sSimType = True
        End If

        ' In a multiplayer league a loaded user never gets sim mode, even on the current day.
        If League.IsMPLeague And UserLoaded > 0 Then
            sSimType = False
        End If

        bIsComplete = False
        iCounter = 0

        ' All sixteen slots go back to 0 so game numbers from an earlier call cannot be matched in
        ' the second pass when this day selects fewer games.
        For k = 1 To 16

            iGames(k) = 0
        Next

        '----------------------------------
        'Initially see if there's a real game
        If intDay4Sim >= 1 And intDay4Sim <= 142 Then

            ' First pass: collect the game numbers to show, in schedule order. Entries with a zero
            ' Home or Visitor are skipped here and so are never drawn as cards.
            For iGame = 1 To ScheduleList(intDay4Sim).Count

                If ScheduleList(intDay4Sim).Item(iGame).Home > 0 And ScheduleList(intDay4Sim).Item(iGame).Visitor > 0 Then

                    ' Below 1000 the value is a conference ID, and a game qualifies when either
                    ' team belongs to it. From 1000 up the view takes games where either team has
                    ' a Rank above 0, stopping once 16 are collected.
                    If ConferenceLoaded < 1000 Then
                        If TeamList.Item(ScheduleList(intDay4Sim).Item(iGame).Home).ConferenceID = ConferenceLoaded Or TeamList.Item(ScheduleList(intDay4Sim).Item(iGame).Visitor).ConferenceID = ConferenceLoaded Then
                            iCounter += 1
                            ' Slots fill from 1 upward, so slot order follows the order of entries
                            ' in ScheduleList for the day.
                            iGames(iCounter) = ScheduleList(intDay4Sim).Item(iGame).GameNo
                        End If
                    Else
                        If (iCounter < 16) And ((TeamList.Item(ScheduleList(intDay4Sim).Item(iGame).Home).Rank > 0) Or (TeamList.Item(ScheduleList(intDay4Sim).Item(iGame).Visitor).Rank > 0)) Then
                            iCounter += 1
                            iGames(iCounter) = ScheduleList(intDay4Sim).Item(iGame).GameNo
                        End If
                    End If

                End If
            Next

        End If

        g_iPageLoad = 0

        '-------------------------------
        g_iPageLoad = 1

        ' Second pass: iCounter is reused as the next slot to fill and jRow as one past the last
        ' slot written. Because both passes visit entries in the same order, comparing against
        ' iGames(iCounter) alone is enough. With games 5 and 9 chosen, game 5 fills gamegrid1,
        ' game 9 fills gamegrid2, and jRow ends at 3.
        If intDay4Sim >= 1 And intDay4Sim <= 142 Then

            ' Starts true and is cleared by any entry with both teams set but a zero score on
            ' either side. It feeds the end-of-day check at the bottom.
            bIsComplete = True

            iCounter = 1
            jRow = 1


            For iGame = 1 To ScheduleList(intDay4Sim).Count

                With ScheduleList(intDay4Sim).Item(iGame)

                    ' This runs for every entry, shown or not, so one unfinished game anywhere on
                    ' the day keeps bIsComplete false.
                    If .Home > 0 And .Visitor > 0 And (.HomeScore = 0 Or .VisitorScore = 0) Then

                        bIsComplete = False

                        ' With AutoSim on, PlayWatch keeps its stored value. Otherwise any
                        ' unfinished game involving a human-owned team is marked PlayWatch; this
                        ' branch only sets it true and never clears it.
                        If League.AutoSim = True Then
                            If .PlayWatch = True Then
                                .PlayWatch = True
                            Else
                                .PlayWatch = False
                            End If
                        Else
                            If .Home > 0 Then
                                If TeamList.Item(.Home).HumanOwned = True Then
                                    .PlayWatch = True
                                End If
                            End If
                            If .Visitor > 0 Then
                                If TeamList.Item(.Visitor).HumanOwned = True Then
                                    .PlayWatch = True
                                End If
                            End If
                        End If
                    End If

                    ' iPlaySimBut is false when either team is 0, and then the header row is drawn
                    ' without the Game Preview icon.
                    If .Home = 0 Or .Visitor = 0 Then
                        iPlaySimBut = False
                    Else
                        iPlaySimBut = True
                    End If

                    ' Only the entry whose game number equals the next selected one is drawn.
                    ' Unselected entries fall through with iCounter and jRow unchanged.
                    If .GameNo = iGames(iCounter) Then

                        ' Ownership only changes the header icon, which is blue when either team
                        ' is human-owned.
                        If (TeamList.Item(.Visitor).HumanOwned = True) Or (TeamList.Item(.Home).HumanOwned = True) Then
                            bGameIsOwned = True
                        Else
                            bGameIsOwned = False
                        End If

                        sGameType = ""

                        '----------------------------------------
                        If .VisitorScore = 0 And .HomeScore = 0 Then

                            sGameType += "<table class='ui compact inverted table' style='width: 100%;'>"
                            sGameType += "<thead>"

                            ' Tournament games get the stream icon and a small tournament logo in
                            ' the visitor row's right cell. Other games get the basketball icon
                            ' and no logo.
                            If .Tournament = True Then

                                sTournamentLogo = ModGlobals.GetTournamentSmallLogo(.TournamentNumber)
                                If bGameIsOwned = True Then
                                    sOwnedClass = "<i class='blue stream icon'></i>"
                                Else
                                    sOwnedClass = "<i class='stream icon'>"
                                End If
                            Else
                                sTournamentLogo = ""
                                If bGameIsOwned = True Then
                                    sOwnedClass = "<i class='blue basketball ball icon'></i>"
                                Else
                                    sOwnedClass = "<i class='basketball ball icon'>"
                                End If
                            End If

                            '------------------------------
                            ' Write play/watch 
                            If sSimType = True Then

                                ' In sim mode the header carries a Play/Watch checkbox whose
                                ' checked state mirrors PlayWatch. Its id is chk-play plus the
                                ' slot number, and the preview icon's id is preview plus the slot
                                ' number, so client code can tie a click back to slot iCounter.
                                ' The owned and unowned branches emit the same markup apart from
                                ' sOwnedClass.
                                If iPlaySimBut = True Then

                                    If bGameIsOwned = True Then

                                        If .PlayWatch = True Then
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checked checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                        Else
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                        End If

                                    Else

                                        If .PlayWatch = True Then
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checked checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                        Else
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                        End If
                                    End If

                                Else
                                    '-----------------------
                                    ' No Play/Watch
                                    If bGameIsOwned = True Then

                                        ' Without a preview icon the third header cell stays
                                        ' empty, but the Play/Watch checkbox is still drawn.
                                        If .PlayWatch = True Then
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checked checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'></th></tr>"
                                        Else
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'></th></tr>"
                                        End If

                                    Else

                                        If .PlayWatch = True Then
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checked checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'></th></tr>"
                                        Else
                                            sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "<div class='ui checkbox playsimgame' id='chk-play" & iCounter & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label>" & "</th><th width='15%'></th></tr>"
                                        End If
                                    End If
                                End If


                            Else
                                '------------------------------------
                                ' All Game Sim - no play watch checkbox

                                If iPlaySimBut = True Then

                                    ' Outside sim mode no checkbox is drawn; the preview icon
                                    ' appears only when iPlaySimBut allows it.
                                    If bGameIsOwned = True Then
                                        sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                    Else
                                        sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "</th><th width='15%'>" & "<div data-tooltip='Game Preview' data-position='top left' data-inverted=''>" & "<i class='file alternate outline icon' id='preview" & iCounter & "'></i>" & "</div></th></tr>"
                                    End If

                                Else

                                    If bGameIsOwned = True Then
                                        sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "</th><th width='15%'>" & "</th></tr>"
                                    Else
                                        sGameType += "<tr><th width='25%'>" & sOwnedClass & "</th>" & "<th width='60%'>" & "</th><th width='15%'>" & "</th></tr>"
                                    End If
                                End If

                            End If


                            '-----------------------------------

                            sGameType += "</thead>"

                            sGameType += "<tbody>"

                            '-----------------------------------------------
                            ' For Unplayed Games

                            If .TournamentNumber = 90 Then

                                ' Games with TournamentNumber 90 show each team's seed in brackets
                                ' and a plain win-loss record, such as [3] School (25-7), instead
                                ' of rank and NET details.
                                sVisitorTeam = "[" & .VisitorSeed & "] " & TeamList.Item(.Visitor).GetSchoolName()
                                sVisitorRecord = "(" & TeamList.Item(.Visitor).Wins & "-" & TeamList.Item(.Visitor).Losses & ")"
                                sHomeTeam = "[" & .HomeSeed & "] " & TeamList.Item(.Home).GetSchoolName()
                                sHomeRecord = "(" & TeamList.Item(.Home).Wins & "-" & TeamList.Item(.Home).Losses & ")"

                            Else

                                ' Unplayed games take each team's current Rank from TeamList,
                                ' prefixed with #, as in #12 School; unranked teams show the name
                                ' alone.
                                If TeamList.Item(.Visitor).Rank > 0 Then
                                    sVisitorTeam = "#" & TeamList.Item(.Visitor).Rank & " " & TeamList.Item(.Visitor).GetSchoolName()

                                Else

                                    sVisitorTeam = TeamList.Item(.Visitor).GetSchoolName()

                                End If

                                If TeamList.Item(.Home).Rank > 0 Then
                                    sHomeTeam = "#" & TeamList.Item(.Home).Rank & " " & TeamList.Item(.Home).GetSchoolName()

                                Else
                                    sHomeTeam = TeamList.Item(.Home).GetSchoolName()

                                End If

                                '---------------------------------------------
                                ' Records for teams are done differently for a tournament or a regular game

                                If .Tournament = True Then

                                    ' Tournament games other than number 90 show only the overall
                                    ' wins and losses.
                                    sVisitorRecord = "(" & TeamList.Item(.Visitor).Wins & "-" & TeamList.Item(.Visitor).Losses & ")"
                                    sHomeRecord = "(" & TeamList.Item(.Home).Wins & "-" & TeamList.Item(.Home).Losses & ")"

                                Else

                                    ' Same-conference regular games show the overall record, the
                                    ' conference record with its abbreviation, and the NET rank,
                                    ' as in (18-6, 9-3 ABC, 41 NET). Cross-conference games show
                                    ' the visitor's away record and the home team's home record in
                                    ' that middle position instead.
                                    If TeamList.Item(.Home).ConferenceID = TeamList.Item(.Visitor).ConferenceID Then
                                        sVisitorRecord = "(" & TeamList.Item(.Visitor).Wins & "-" & TeamList.Item(.Visitor).Losses & ", " & TeamList.Item(.Visitor).ConfWins & "-" & TeamList.Item(.Visitor).ConfLosses & " " & ConferenceList.Item(TeamList.Item(.Visitor).ConferenceID).GetConfAbbrev() & ", " & TeamList.Item(.Visitor).RPIRank & " NET)"
                                        sHomeRecord = "(" & TeamList.Item(.Home).Wins & "-" & TeamList.Item(.Home).Losses & ", " & TeamList.Item(.Home).ConfWins & "-" & TeamList.Item(.Home).ConfLosses & " " & ConferenceList.Item(TeamList.Item(.Home).ConferenceID).GetConfAbbrev() & ", " & TeamList.Item(.Home).RPIRank & " NET)"
                                    Else
                                        sVisitorRecord = "(" & TeamList.Item(.Visitor).Wins & "-" & TeamList.Item(.Visitor).Losses & ", " & TeamList.Item(.Visitor).AwayWins & "-" & TeamList.Item(.Visitor).AwayLosses & " Away, " & TeamList.Item(.Visitor).RPIRank & " NET)"
                                        sHomeRecord = "(" & TeamList.Item(.Home).Wins & "-" & TeamList.Item(.Home).Losses & ", " & TeamList.Item(.Home).HomeWins & "-" & TeamList.Item(.Home).HomeLosses & " Home, " & TeamList.Item(.Home).RPIRank & " NET)"
                                    End If
                                End If

                            End If

                            sGameType += "<tr><td>" & "<img height=40 width=40 src=disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath & ">" & "</td><td>" & "<label><b>" & sVisitorTeam & "</b></label><br /><label style='font-size:11px'>" & sVisitorRecord & "</label>" & "</td><td>" & sTournamentLogo & "</td></tr>"

                            sGameType += "<tr><td>" & "<img height=40 width=40 src=disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath & ">" & "</td><td>" & "<label><b>" & sHomeTeam & "</b></label><br /><label style='font-size:11px'>" & sHomeRecord & "</label>" & "</td><td></td></tr>"

                            sGameType += "</tbody>"

                        Else
                            '-----------------------------------
                            ' For Completed games

                            sGameType += "<table class='ui compact inverted table' style='width: 100%;'>"
                            sGameType += "<thead>"

                            ' The completed header marks overtime when either OT field is
                            ' positive, with 35/50 column widths instead of 25/60. Its link's
                            ' boxscoreID attribute carries the game number for the client.
                            If .HomeOT > 0 Or .VisitorOT > 0 Then
                                sGameType += "<tr><th width='35%'>FINAL (OT)</th><th width='50%'></th><th width='15%'>" & "<h5><a boxscoreID = " & .GameNo & " class='boxscore-link'>" & "Boxscore" & "</a></h5></th></tr>"
                            Else
                                sGameType += "<tr><th width='25%'>FINAL</th><th width='60%'></th><th width='15%'>" & "<h5><a boxscoreID = " & .GameNo & " class='boxscore-link'>" & "Boxscore" & "</a></h5></th></tr>"
                            End If

                            sGameType += "</thead>"
                            sGameType += "<tbody>"


                            If .TournamentNumber = 90 Then

                                sVisitorTeam = "[" & .VisitorSeed & "] " & TeamList.Item(.Visitor).GetSchoolName()
                                sHomeTeam = "[" & .HomeSeed & "] " & TeamList.Item(.Home).GetSchoolName()

                            Else

                                ' Completed games use the ranks stored on the schedule entry
                                ' rather than TeamList's current Rank, which is what unplayed
                                ' cards use.
                                If .VisitorRank > 0 Then
                                    sVisitorTeam = "#" & .VisitorRank & " " & TeamList.Item(.Visitor).GetSchoolName()
                                Else
                                    sVisitorTeam = TeamList.Item(.Visitor).GetSchoolName()
                                End If

                                If .HomeRank > 0 Then
                                    sHomeTeam = "#" & .HomeRank & " " & TeamList.Item(.Home).GetSchoolName()
                                Else
                                    sHomeTeam = TeamList.Item(.Home).GetSchoolName()
                                End If

                            End If

                            ' On finals the score fills the right cell, and the mascot name
                            ' replaces the record line.
                            sGameType += "<tr><td>" & "<img height=40 width=40 src=disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath & ">" & "</td><td>" & "<label><b>" & sVisitorTeam & "</b></label><br /><label style='font-size:11px'>" & TeamList.Item(.Visitor).GetMascotName & "</label>" & "</td><td>" & "<h2>" & .VisitorScore & "</h2></td></tr>"
                            sGameType += "<tr><td>" & "<img height=40 width=40 src=disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath & ">" & "</td><td>" & "<label><b>" & sHomeTeam & "</b></label><br /><label style='font-size:11px'>" & TeamList.Item(.Home).GetMascotName & "</label>" & "</td><td>" & "<h2>" & .HomeScore & "</h2></td></tr>"
                            sGameType += "</tbody>"

                        End If

                        sGameType += "</table><p></p>"

                        ' Each card replaces the contents of its gamegrid element, so stale markup
                        ' from an earlier call is overwritten slot by slot.
                        sCardDivID = "gamegrid" & iCounter

                        Call webui.html("#" & sCardDivID, sGameType, False)

                        iCounter += 1
                        jRow += 1

                        ' Holds iCounter at 16 at most so iGames is not indexed past the last slot
                        ' the first pass fills. jRow keeps counting regardless.
                        If iCounter >= 17 Then
                            iCounter = 16
                        End If

                    End If

                End With

            Next iGame

            ' Slots from jRow onward are cleared so cards from a previously viewed, fuller day
            ' disappear. With 2 games drawn, jRow is 3 and slots 3 to 16 are emptied; past 16 the
            ' loop does nothing.
            iCounter = jRow

            For iGame = iCounter To 16
                sCardDivID = "gamegrid" & iGame
                Call webui.html("#" & sCardDivID, "", False)
            Next


        ElseIf intDay4Sim = 143 Then

            ' Day 143 shows a single recap card in gamegrid1 with the league logo, the main
            ' tournament name and a Watch button with id btnshowrecap. Slots 2 to 16 are then
            ' cleared.
            sGameType = ""
            sGameType = "<table class='ui compact inverted table' style='width: 100%;'>"
            sGameType += "<thead>"

            sGameType += "<tr><th width='25%'></th><th width='60%'></th><th width='15%'>" & "<h5>" & "</h5></th></tr>"

            sGameType += "</thead>"

            sGameType += "<tbody>"

            sGameType += "<tr><td>" & "<img height=40 width=40 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & ">" & "</td><td>" & "<label><b>" & League.GetMainTourn() & " Tournament" & "</b></label><br /><label style='font-size:11px'>" & "Tournament Recap" & "</label>" & "</td><td></td></tr>"

            sGameType += "<tr><td></td><td>" & "<button class='ui ddscb-blue button' id='btnshowrecap'>" & "Watch" & "</button>" & "</td><td></td></tr>"

            sGameType += "</table><p></p>"

            Call webui.html("#" & "gamegrid1", sGameType, False)

            For iGame = 2 To 16
                sCardDivID = "gamegrid" & iGame
                Call webui.html("#" & sCardDivID, "", False)
            Next

        Else

            ' All Star Day???

            For iGame = 1 To 16
                ' Any other day, including 0, negatives and days above 143, just clears all
                ' sixteen slots.
                sCardDivID = "gamegrid" & iGame
                Call webui.html("#" & sCardDivID, "", False)
            Next

        End If

        '--------------------------------------
        ' Display yesterday's scores

        If League.ShowPriorSimDay Then

            ' The prior-day strip is rebuilt on every call while the league option is on and
            ' cleared when it is off, so it never lingers from another day.
            Dim sBoxScore As String
            Dim iYesterdaysGames As Integer
            ' Holds the previous day's index into ScheduleList, for example 41 when day 42 is
            ' shown.
            iYesterdaysGames = intDay4Sim - 1
            sBoxScore = "<div class='ui divider'></div>"
            sBoxScore += "<h4 style='color:#F3F4F4'>Yesterday's Scores</h4>"
            sBoxScore += "<div class='ui eight column grid'>"

            Dim bConfiguredPriorDay As Boolean
            Dim bDisplayScore As Boolean

            bConfiguredPriorDay = True

            ' For day 1 or earlier, or a day after League.GameDate, the strip keeps only its
            ' divider and heading with an empty grid.
            If iYesterdaysGames < 1 Or intDay4Sim > League.GameDate Then
                bConfiguredPriorDay = False
            End If

            If bConfiguredPriorDay = True Then

                Dim iGameCounter As Integer

                iGameCounter = 0

                For iGame = 1 To ScheduleList(iYesterdaysGames).Count

                    With ScheduleList(iYesterdaysGames).Item(iGame)

                        bDisplayScore = False

                        ' Same selection rule as the first pass: a conference match below 1000,
                        ' otherwise games with a ranked team.
                        If .Home > 0 And .Visitor > 0 Then

                            If ConferenceLoaded < 1000 Then
                                If TeamList.Item(.Home).ConferenceID = ConferenceLoaded Or TeamList.Item(.Visitor).ConferenceID = ConferenceLoaded Then
                                    bDisplayScore = True
                                End If
                            Else
                                If ((TeamList.Item(.Home).Rank > 0) Or (TeamList.Item(.Visitor).Rank > 0)) Then
                                    iGameCounter += 1
                                    ' iGameCounter counts every ranked game found, and only the
                                    ' first 16 are shown.
                                    If iGameCounter <= 16 Then
                                        bDisplayScore = True
                                    End If
                                End If
                            End If
                        End If


                        ' Each shown game becomes one column of the eight-column grid, holding the
                        ' visitor logo and score, the home logo and score, and a Box link carrying
                        ' the game number.
                        If bDisplayScore Then
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<div class='ui three column grid'>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<div class='ui two column grid'>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<img height=20 width=20 src=disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & ">"
                            sBoxScore += "</div>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<font size='2' style='color:#F3F4F4'>" & .VisitorScore & "</font>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<div class='ui two column grid'>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<img height=20 width=20 src=disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & ">"
                            sBoxScore += "</div>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "<font size='2' style='color:#F3F4F4'>" & .HomeScore & "</font>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                            sBoxScore += "<div class='ui column'>"
                            sBoxScore += "&nbsp;&nbsp;<a boxscoreID = " & .GameNo & " class='boxscore-link'>" & "Box" & "</a>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                            sBoxScore += "</div>"
                        End If


                    End With

                Next

            End If

            ' Closes the eight-column grid opened before the loop, whether or not any games were
            ' added.
            sBoxScore += "</div>"
            Call webui.html("#yesterdaysscores", sBoxScore, False)
        Else
            Call webui.html("#yesterdaysscores", "", False)
        End If

        ' When the current day is in sim mode, every game has scores and StopForSelectionShow is
        ' false, the client runs updateBlockChange(), then CheckEndSimDay runs, then
        ' dayschedule.html is reloaded, in that order.
        If sSimType = True And bIsComplete = True And StopForSelectionShow = False Then
            Call webui.executeJavaScript("updateBlockChange()")
            Call modProcesses.CheckEndSimDay()
            Call g_webUI.GoToPage("dayschedule.html", True)
        End If

        ' The same sSimType that chose the header controls is handed back under playsim.
        rtnobject.Add("playsim", sSimType)

        Return (rtnobject)

    End Function



End Class
