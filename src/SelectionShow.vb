' Runs a step-by-step tournament selection show on a web page. loadSetupBrackets reads the play-in
' and first-round pairings from the post-season schedule lists into class arrays. Each
' loadShowGame call then moves the iNextGame cursor on by one matchup and writes team logos,
' records and bracket slots into page elements by id: four play-in games first, then 32
' first-round games, then a closing step that returns proceed N. Commentary is picked at random
' from fixed templates; the first line goes straight to a toast, while the second is kept in
' sComment2, returned, and shown later by loadSecondComment. loadSetupBrackets must run before the
' first loadShowGame, and loadEndShow leaves the page by navigating elsewhere.
Imports ElectricUI

''' <summary>
''' Page handler whose public load functions take a WebUI and a JSON object and return either
''' Nothing or a dictionary. Page content updates go through the global g_webUI rather than the
''' webui argument; only the window title in OnLoadEnd and the navigation in loadEndShow use webui.
''' </summary>
Public Class selectionshow
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Show cursor. loadSetupBrackets sets it to -4, and each loadShowGame call adds one before
    ''' branching, so -3 to 0 are the play-in games, 1 to 32 the first-round games and 33 the
    ''' closing step.
    ''' </summary>
    Dim iNextGame As Integer
    ''' <summary>
    ''' Play-in team ids at indices 1 to 8, in pairs: the odd index holds a game's home team and the
    ''' next even index its visitor, so play-in game k uses indices 2k-1 and 2k. Index 0 is not
    ''' used.
    ''' </summary>
    Dim iPIG(8) As Integer
    ''' <summary>
    ''' First-round home teams by game number 1 to 32. Column 1 is the team id and column 2 its
    ''' seed; the seed also picks the #bracket slot the team is drawn into.
    ''' </summary>
    Dim iHome(32, 2) As Integer
    ''' <summary>
    ''' Same layout as iHome, for the visitors. A team id of 0 marks a game whose visitor is still
    ''' to come from a play-in game.
    ''' </summary>
    Dim iAway(32, 2) As Integer
    ''' <summary>
    ''' Region index for each first-round game, passed to League.GetRegions to build the heading.
    ''' </summary>
    Dim iRegion(32) As Integer
    ''' <summary>
    ''' Second commentary line. loadShowGame writes it, and loadSecondComment and the returned
    ''' dictionary read it, so it carries over from one call to the next.
    ''' </summary>
    Dim sComment2 As String

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Resets the shared sLastForm flag to NO as the page starts loading.
        sLastForm = "NO"
        ' Also clears the shared UseCardOrder flag for this page.
        UseCardOrder = False
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Fills the window title area with a small logo followed by the show's name.
        webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=exe://wssnlogo_small.png> Selection Show")
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub
    Public Overrides Function GetBackgroundURL() As String
        ' Background image from the application's html resources, supplied through
        ' ICustomPageBackground.
        Return "app://html/images/selectionshow/selectionshowbg.png"
    End Function

    ''' <summary>
    ''' Builds the show's data from the post-season schedules, then starts the show in the page
    ''' script. It returns Nothing; everything it produces lives in the class fields.
    ''' </summary>
    Public Function loadSetupBrackets(webui As WebUI, jsonObj As Object)
        Dim i, j, p As Integer
        ' A fresh CSchedule is used only to fill the post-season ScheduleList entries, which the
        ' loops below read, so that call must come first.
        Dim ss As CSchedule = New CSchedule

        'REGION AND SEEDING DATA
        ss.InitializePostSeasonSchedules()
        ' One below the first play-in step: loadShowGame increments before it branches, so its
        ' first call lands on -3.
        iNextGame = -4

        ' j counts only the play-in games found (tournament number 90 in list 122), using two
        ' slots per game. The layout expects four such games, since iPIG has room for indices 1 to
        ' 8.
        j = 0
        ' Schedule items are read with 1-based indices up to Count.
        For i = 1 To ModGlobals.ScheduleList(122).Count
            If ModGlobals.ScheduleList(122).Item(i).TournamentNumber = 90 Then
                j = j + 1
                ' Home goes to the odd index and the visitor to the next even one, which keeps
                ' each play-in pair adjacent for loadShowGame's n1 and n2.
                iPIG(j) = ModGlobals.ScheduleList(122).Item(i).Home
                j = j + 1
                iPIG(j) = ModGlobals.ScheduleList(122).Item(i).Visitor
            End If
        Next
        ' j restarts, so first-round games are numbered from 1 in the order found: all of list
        ' 124, then list 125. That order decides which eight-game block, and so which bracket
        ' clearing in loadShowGame, each game falls into.
        j = 0
        For i = 124 To 125
            For p = 1 To ModGlobals.ScheduleList(i).Count
                If ModGlobals.ScheduleList(i).Item(p).TournamentNumber = 90 Then
                    j = j + 1
                    ' Region, teams and seeds for a game all share the same row j.
                    iRegion(j) = ModGlobals.ScheduleList(i).Item(p).Region
                    iHome(j, 1) = ModGlobals.ScheduleList(i).Item(p).Home
                    iAway(j, 1) = ModGlobals.ScheduleList(i).Item(p).Visitor
                    ' Seeds sit in column 2 next to the team id. A visitor id of 0 is stored as
                    ' read, and it is what later marks a slot waiting on a play-in winner.
                    iHome(j, 2) = ModGlobals.ScheduleList(i).Item(p).HomeSeed
                    iAway(j, 2) = ModGlobals.ScheduleList(i).Item(p).VisitorSeed
                End If
            Next
        Next

        ' Called only after every array is filled, so the script never starts on a partial
        ' bracket.
        g_webUI.executeJavaScript("vbStartSelectionShow()")
        Return Nothing
    End Function
    ''' <summary>
    ''' Shows the opening host line in the first toast, picking one of five welcomes that each
    ''' include the main tournament name.
    ''' </summary>
    Public Function loadStartShow1(webui As WebUI, jsonObj As Object)
        Dim sComment As String
        ' Each case covers a single value and there is no Case Else, so this relies on RandomRange
        ' returning 1 to 5 here.
        Select Case RandomRange(1, 5)
            Case 1
                sComment = "Welcome to the Summit Broadcast Network for the " & League.GetMainTourn & " Tournament Selection Show. This tournament promises to be filled with excitement and plenty of upsets I am sure."
            Case 2
                sComment = "Welcome to the SBN presentation of the " & League.GetMainTourn & " Tournament Selection Show. The craziness of March is about to begin."
            Case 3
                sComment = "Welcome to the " & League.GetMainTourn & " Tournament Selection Show presented by the SBN. 68 teams are about to begin their road to a national championship."
            Case 4
                sComment = "Welcome to the Summit Broadcast Network for the " & League.GetMainTourn & " Tournament Selection Show. The brackets are now just moments away from being unveiled. What an exciting night!"
            Case 5
                sComment = "Welcome to the " & League.GetMainTourn & " Tournament Selection Show. Teams across the country are tuned in to see their fate determined by the selection committee for the national championship tournament."
        End Select
        ' Backslashes are doubled before quotes are escaped, so the text fits in a single-quoted
        ' JavaScript string. In the other order, the backslashes just added for the quotes would
        ' be doubled too. The escaping matters because GetMainTourn is inserted into the text.
        g_webUI.executeJavaScript("showSSToast1('" & Replace(Replace(sComment, "\", "\\"), "'", "\'") & "')")
        Return Nothing
    End Function
    ''' <summary>
    ''' Reply line for the second toast, picked the same way as in loadStartShow1.
    ''' </summary>
    Public Function loadStartShow2(webui As WebUI, jsonObj As Object)
        Dim sComment As String
        Select Case RandomRange(1, 5)
            Case 1
                sComment = "Yes it is going to be a tremendous tournament. I am ready to get on the road to crowning a new national champion!"
            Case 2
                sComment = "There is simply not a better sporting event than this tournament. I can not wait to see the brackets unveiled here tonight."
            Case 3
                sComment = "You are so right, my friend and it is not just the 68 teams who get in that are waiting tonight. There are going to be some disappointed schools and fans too."
            Case 4
                sComment = "March and college basketball...it is the perfect pairing. I cannot wait to see the top seeds!"
            Case 5
                sComment = "I can hardly contain my excitement. This tournament has everything. Drama, upsets, redemption, Cinderella stories...and most of all great basketball."
        End Select
        ' None of the five fixed lines contains an apostrophe or a backslash, so they go into the
        ' JavaScript literal without the escaping the other toasts use. A line with either
        ' character would end the literal early.
        g_webUI.executeJavaScript("showSSToast2('" & sComment & "')")
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the show on one step, renders it, and returns a dictionary with "proceed" and
    ''' "othercomment" (the current sComment2). Steps -3 to 0 show a play-in game, 1 to 32 a
    ''' first-round game with its bracket entries, and 33 the sign-off. Any later value renders
    ''' nothing and returns Y with the previous second comment.
    ''' </summary>
    Public Function loadShowGame(webui As WebUI, jsonObj As Object)
        Dim sComment As String
        Dim sReturn As String
        Dim di As Generic.Dictionary(Of String, Object) = New Generic.Dictionary(Of String, Object)
        Dim iR As Integer

        Dim n1, n2 As Integer
        Dim str As String

        ' Incremented before branching, so the -4 set by loadSetupBrackets is never shown as a
        ' step itself.
        iNextGame = iNextGame + 1

        ' Play-in step. n1 and n2 are the iPIG indices of the home team and the visitor; for
        ' example, -1 gives 5 and 6, the third play-in game.
        If iNextGame <= 0 Then
            If iNextGame = -3 Then
                n1 = 1
                n2 = 2
            ElseIf iNextGame = -2 Then
                n1 = 3
                n2 = 4
            ElseIf iNextGame = -1 Then
                n1 = 5
                n2 = 6
            ElseIf iNextGame = 0 Then
                n1 = 7
                n2 = 8
            End If

            str = ""
            ' Play-in games get a fixed location and subtitle instead of a region name.
            str = "<label style='font-family:Oswald; font-size:70px; width:1400px; color:white; display:block; text-align:center'>DAYTON</label>"
            g_webUI.html("#regionlocation", str & "", False)

            str = ""
            str = "<label style='font-family:Oswald; font-size:30px; width:1400px; color:#7acaf5; display:block; text-align:center'>PLAY IN GAMES</label>"
            g_webUI.html("#regionname", str & "", False)

            'AWAY TEAM LOGO AND RECORD
            str = ""
            ' The visitor (even index) is drawn on the away side and the home team (odd index) on
            ' the home side.
            str = "<div style ='width:150px; height:150px'>"
            str = str & "<div style='position:relative; width:150px; height:150px'>"
            ' Logos load from the disk graphics/logos folder, using the team's GetLogoPath.
            str = str & "<img style='height:150px; width:150px; position:absolute; left:0px; top:0px' src='disk://graphics/logos/" & TeamList.Item(iPIG(n2)).GetLogoPath & "'>"
            str = str & "</div>"
            str = str & "</div>"
            g_webUI.html("#awaylogo", str & "", False)

            str = ""
            ' A positive Rank adds a "#n " prefix; an unranked team shows only its name and
            ' win-loss record.
            If TeamList.Item(iPIG(n2)).Rank > 0 Then
                str = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:left'>#" & TeamList.Item(iPIG(n2)).Rank & " " & TeamList.Item(iPIG(n2)).GetSchoolName & "<br>(" & TeamList.Item(iPIG(n2)).Wins & "-" & TeamList.Item(iPIG(n2)).Losses & ")</label>"
            Else
                str = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:left'>" & TeamList.Item(iPIG(n2)).GetSchoolName & "<br>(" & TeamList.Item(iPIG(n2)).Wins & "-" & TeamList.Item(iPIG(n2)).Losses & ")</label>"
            End If
            g_webUI.html("#awayrecord", str & "", False)

            'HOME TEAM LOGO AND RECORD
            str = ""
            str = "<div style ='width:150px; height:150px'>"
            str = str & "<div style='position:relative; width:150px; height:150px'>"
            str = str & "<img style='height:150px; width:150px; position:absolute; left:0px; top:0px' src='disk://graphics/logos/" & TeamList.Item(iPIG(n1)).GetLogoPath & "'>"
            str = str & "</div>"
            str = str & "</div>"
            g_webUI.html("#homelogo", str & "", False)

            str = ""
            If TeamList.Item(iPIG(n1)).Rank > 0 Then
                str = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:right'>#" & TeamList.Item(iPIG(n1)).Rank & " " & TeamList.Item(iPIG(n1)).GetSchoolName & "<br>(" & TeamList.Item(iPIG(n1)).Wins & "-" & TeamList.Item(iPIG(n1)).Losses & ")</label>"
            Else
                str = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:right'>" & TeamList.Item(iPIG(n1)).GetSchoolName & "<br>(" & TeamList.Item(iPIG(n1)).Wins & "-" & TeamList.Item(iPIG(n1)).Losses & ")</label>"
            End If
            g_webUI.html("#homerecord", str & "", False)

            ' Each play-in step sets its own sComment2 from GetPlayInComment with the matching
            ' type, so the second toast stays in step with the game on screen.
            If iNextGame = -3 Then
                sComment = "The tournament kicks off with one of four play-in games which will put " & TeamList.Item(iPIG(n1)).GetSchoolName & " against " & TeamList.Item(iPIG(n2)).GetSchoolName & " for the chance to move into the field of 64."
                sComment2 = GetPlayInComment(1)
            ElseIf iNextGame = -2 Then
                sComment = "From there we move to the second play-in game which will put " & TeamList.Item(iPIG(n1)).GetSchoolName & " against " & TeamList.Item(iPIG(n2)).GetSchoolName & " also for the chance to earn a 16 seed."
                sComment2 = GetPlayInComment(2)
            ElseIf iNextGame = -1 Then
                sComment = "The other two play-in games feature the four weakest at-large teams. First up will be " & TeamList.Item(iPIG(n1)).GetSchoolName & " against " & TeamList.Item(iPIG(n2)).GetSchoolName & " with the winner advancing into a 12 seed."
                sComment2 = GetPlayInComment(3)
            ElseIf iNextGame = 0 Then
                sComment = "The final play-in game will pit " & TeamList.Item(iPIG(n1)).GetSchoolName & " against " & TeamList.Item(iPIG(n2)).GetSchoolName & " with the winner advancing into a 12 seed."
                sComment2 = GetPlayInComment(4)
            End If

            ' Only the first comment is shown here; sComment2 goes back to the caller through the
            ' dictionary.
            g_webUI.executeJavaScript("showSSToast1('" & Replace(Replace(sComment, "\", "\\"), "'", "\'") & "')")

        ElseIf iNextGame >= 1 And iNextGame <= 32 Then
            'CLEAR BRACKETS IF NEW REGION
            If iNextGame = 1 Or iNextGame = 9 Or iNextGame = 17 Or iNextGame = 25 Then
                ' Games 1, 9, 17 and 25 each start a new block of eight, so all 16 bracket slots
                ' are emptied before that block's games fill them again by seed.
                For iR = 1 To 16
                    sReturn = ""
                    g_webUI.html("#bracket" & iR, sReturn & "", False)
                Next iR
            End If

            'REGION AND ROUND INFORMATION
            sReturn = ""
            ' The heading is the game's region name in upper case.
            sReturn = "<label style='font-family:Oswald; font-size:70px; width:1400px; color:white; display:block; text-align:center'>" & UCase(League.GetRegions(iRegion(iNextGame))) & "</label>"
            g_webUI.html("#regionlocation", sReturn & "", False)

            sReturn = ""
            sReturn = "<label style='font-family:Oswald; font-size:30px; width:1400px; color:#7acaf5; display:block; text-align:center'>FIRST ROUND</label>"
            g_webUI.html("#regionname", sReturn & "", False)

            Dim sColor As String
            ' A visitor id of 0 means the opponent is a play-in winner. The away logo and record
            ' are blanked, and the bracket slot gets a black seed box plus the names of both
            ' play-in teams.
            If iAway(iNextGame, 1) = 0 Then
                'AWAY TEAM LOGO AND RECORD
                sReturn = ""
                g_webUI.html("#awaylogo", sReturn & "", False)
                g_webUI.html("#awayrecord", sReturn & "", False)

                'PLAY-IN WINNER BRACKET
                sReturn = "<div class='ui two column grid'>"

                sReturn = sReturn & "<div class='ui column' style='width:30px; height:30px'>"
                ' The seed box is black here because there is no team colour to use yet.
                sReturn = sReturn & "<label style='font-family:League Spartan; font-size:20px; width:30px; height:30px; background-color:black; color:white; display:block; text-align:center; padding-top:5px'>" & iAway(iNextGame, 2) & "</label>"
                sReturn = sReturn & "</div>"

                sReturn = sReturn & "<div class='ui column' style='width:280px; height:30px'>"
                ' Only games 1, 13, 21 and 25 have a play-in label. Game 1 uses play-in game 1
                ' (iPIG 1 and 2), 25 uses game 2 (3 and 4), 13 uses game 3 (5 and 6) and 21 uses
                ' game 4 (7 and 8). The visitor is named first, as elsewhere. Any other game with
                ' a 0 visitor gets a seed box and an empty name column.
                If iNextGame = 1 Then
                    sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>" & UCase(TeamList.Item(iPIG(2)).GetSchoolName & " / " & TeamList.Item(iPIG(1)).GetSchoolName) & "</label>"
                ElseIf iNextGame = 13 Then
                    sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>" & UCase(TeamList.Item(iPIG(6)).GetSchoolName & " / " & TeamList.Item(iPIG(5)).GetSchoolName) & "</label>"
                ElseIf iNextGame = 21 Then
                    sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>" & UCase(TeamList.Item(iPIG(8)).GetSchoolName & " / " & TeamList.Item(iPIG(7)).GetSchoolName) & "</label>"
                ElseIf iNextGame = 25 Then
                    sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>" & UCase(TeamList.Item(iPIG(4)).GetSchoolName & " / " & TeamList.Item(iPIG(3)).GetSchoolName) & "</label>"
                End If
                sReturn = sReturn & "</div>"

                sReturn = sReturn & "</div>"
                ' The slot id is the seed; for example, a 16 seed is drawn into #bracket16, giving
                ' one slot per seed in each region block.
                g_webUI.html("#bracket" & iAway(iNextGame, 2), sReturn & "", False)
            Else
                'AWAY TEAM LOGO AND RECORD
                sReturn = ""
                sReturn = "<div style ='width:150px; height:150px'>"
                sReturn = sReturn & "<div style='position:relative; width:150px; height:150px'>"
                ' Known visitor: the same 150-pixel logo markup used for play-in teams.
                sReturn = sReturn & "<img style='height:150px; width:150px; position:absolute; left:0px; top:0px' src='disk://graphics/logos/" & TeamList.Item(iAway(iNextGame, 1)).GetLogoPath & "'>"
                sReturn = sReturn & "</div>"
                sReturn = sReturn & "</div>"
                g_webUI.html("#awaylogo", sReturn & "", False)

                sReturn = ""
                If TeamList.Item(iAway(iNextGame, 1)).Rank > 0 Then
                    sReturn = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:left'>#" & TeamList.Item(iAway(iNextGame, 1)).Rank & " " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & "<br>(" & TeamList.Item(iAway(iNextGame, 1)).Wins & "-" & TeamList.Item(iAway(iNextGame, 1)).Losses & ")</label>"
                Else
                    sReturn = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:left'>" & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & "<br>(" & TeamList.Item(iAway(iNextGame, 1)).Wins & "-" & TeamList.Item(iAway(iNextGame, 1)).Losses & ")</label>"
                End If
                g_webUI.html("#awayrecord", sReturn & "", False)

                'AWAY TEAM BRACKET
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iAway(iNextGame, 1)).PrimeColor))
                ' sColor is the team's PrimeColor read as an OLE colour value and turned into an
                ' HTML colour string. It colours the seed box and the logo background.
                sReturn = "<div class='ui three column grid'>"
                sReturn = sReturn & "<div class='ui column' style='width:30px; height:30px'>"
                sReturn = sReturn & "<label style='font-family:League Spartan; font-size:20px; width:30px; height:30px; background-color:" & sColor & "; color:white; display:block; text-align:center; padding-top:5px'>" & iAway(iNextGame, 2) & "</label>"
                sReturn = sReturn & "</div>"
                sReturn = sReturn & "<div class='ui column' style='width:30px; height:30px'>"
                sReturn = sReturn & "<img style='height:30px; width:30px; background-color:" & sColor & "' src='disk://graphics/logos/" & TeamList.Item(iAway(iNextGame, 1)).GetLogoPath & "'>"
                sReturn = sReturn & "</div>"
                sReturn = sReturn & "<div class='ui column' style='width:250px; height:30px'>"
                sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>&nbsp;&nbsp;" & UCase(TeamList.Item(iAway(iNextGame, 1)).GetSchoolName) & " (" & TeamList.Item(iAway(iNextGame, 1)).Wins & "-" & TeamList.Item(iAway(iNextGame, 1)).Losses & ")</label>"
                sReturn = sReturn & "</div>"
                sReturn = sReturn & "</div>"
                ' The seed picks the slot, so the away and home entries of a game land in
                ' different slots of the same block.
                g_webUI.html("#bracket" & iAway(iNextGame, 2), sReturn & "", False)
            End If

            'HOME TEAM LOGO AND RECORD
            sReturn = ""
            sReturn = "<div style ='width:150px; height:150px'>"
            sReturn = sReturn & "<div style='position:relative; width:150px; height:150px'>"
            ' The home team is always known in a first-round game, so this side has no empty case.
            sReturn = sReturn & "<img style='height:150px; width:150px; position:absolute; left:0px; top:0px' src='disk://graphics/logos/" & TeamList.Item(iHome(iNextGame, 1)).GetLogoPath & "'>"
            sReturn = sReturn & "</div>"
            sReturn = sReturn & "</div>"
            g_webUI.html("#homelogo", sReturn & "", False)

            sReturn = ""
            If TeamList.Item(iHome(iNextGame, 1)).Rank > 0 Then
                sReturn = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:right'>#" & TeamList.Item(iHome(iNextGame, 1)).Rank & " " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & "<br>(" & TeamList.Item(iHome(iNextGame, 1)).Wins & "-" & TeamList.Item(iHome(iNextGame, 1)).Losses & ")</label>"
            Else
                sReturn = "<label style='font-family:League Spartan; font-size:20px; width:300px; color:white; display:block; text-align:right'>" & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & "<br>(" & TeamList.Item(iHome(iNextGame, 1)).Wins & "-" & TeamList.Item(iHome(iNextGame, 1)).Losses & ")</label>"
            End If
            g_webUI.html("#homerecord", sReturn & "", False)

            'HOME TEAM BRACKET
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iHome(iNextGame, 1)).PrimeColor))
            sReturn = "<div class='ui three column grid'>"
            sReturn = sReturn & "<div class='ui column' style='width:30px; height:30px'>"
            ' The home seed box uses the home team's colour, with the same three-column markup as
            ' the away entry.
            sReturn = sReturn & "<label style='font-family:League Spartan; font-size:20px; width:30px; height:30px; background-color:" & sColor & "; color:white; display:block; text-align:center; padding-top:5px'>" & iHome(iNextGame, 2) & "</label>"
            sReturn = sReturn & "</div>"
            sReturn = sReturn & "<div class='ui column' style='width:30px; height:30px'>"
            sReturn = sReturn & "<img style='height:30px; width:30px; background-color:" & sColor & "' src='disk://graphics/logos/" & TeamList.Item(iHome(iNextGame, 1)).GetLogoPath & "'>"
            sReturn = sReturn & "</div>"
            sReturn = sReturn & "<div class='ui column' style='width:250px; height:30px'>"
            sReturn = sReturn & "<label style='font-family:League Spartan; font-size:11px; color:white; display:block; padding-top:10px'>&nbsp;&nbsp;" & UCase(TeamList.Item(iHome(iNextGame, 1)).GetSchoolName) & " (" & TeamList.Item(iHome(iNextGame, 1)).Wins & "-" & TeamList.Item(iHome(iNextGame, 1)).Losses & ")</label>"
            sReturn = sReturn & "</div>"
            sReturn = sReturn & "</div>"
            ' The home entry is drawn whether or not the visitor is known yet.
            g_webUI.html("#bracket" & iHome(iNextGame, 2), sReturn & "", False)

            'DETERMINE MATCHUP COMMENTARY
            iR = RandomRange(1, 5)
            ' A play-in slot overrides the random pick, because there is no visitor id to name.
            ' Otherwise the iR drawn just above picks a template: 1 to 4 each pick a fixed one,
            ' and any other value falls to the last.
            If iAway(iNextGame, 1) = 0 Then
                sComment = TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " will be watching on Tuesday to find out who their opponent will be as they take on the winner of a play-in game."
            ElseIf iR = 1 Then
                ' Seeds are written home first, for example 1-16.
                sComment = "The " & iHome(iNextGame, 2) & "-" & iAway(iNextGame, 2) & " matchup will be " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " going up against " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & "."
            ElseIf iR = 2 Then
                sComment = "It will be " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " taking on " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " in a " & iHome(iNextGame, 2) & "-" & iAway(iNextGame, 2) & " round one matchup."
            ElseIf iR = 3 Then
                sComment = TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " and " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " will do battle in a matchup of " & iHome(iNextGame, 2) & "-" & iAway(iNextGame, 2) & " seeds."
            ElseIf iR = 4 Then
                sComment = "In a " & iHome(iNextGame, 2) & "-" & iAway(iNextGame, 2) & " matchup we will see " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " take on " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & "."
            Else
                sComment = "The " & iHome(iNextGame, 2) & " seed " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " will be up against the " & iAway(iNextGame, 2) & " seed " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " in a first round matchup."
            End If

            'DEFINE GENERIC COMMENT FOR SECOND BOX
            Dim iP1, iP2 As Integer

            ' Best players are looked up for both sides; with a 0 visitor, GetBestPlayer returns 0
            ' for iP2.
            iP1 = GetBestPlayer(iHome(iNextGame, 1))
            iP2 = GetBestPlayer(iAway(iNextGame, 1))

            ' This draw is always replaced by the branch just below.
            iR = RandomRange(1, 10)
            ' With a play-in visitor the pick is limited to 1 to 4. In the seed 1-2 and 5-6 bands,
            ' those templates name only the home team and its player, so they never need a visitor
            ' id.
            If iAway(iNextGame, 1) = 0 Then
                iR = RandomRange(1, 4)
            Else
                iR = RandomRange(1, 10)
            End If
            ' The home seed chooses the tone of the second comment: 1-2 expect a rout, 3-4 a
            ' likely favourite, 5-6 upset talk, and 7 or more a toss-up. Within a band, iR 1 to 9
            ' pick fixed templates and any other value the last.
            If iHome(iNextGame, 2) <= 2 Then
                If iR = 1 Then
                    sComment2 = "This one should be exciting...that is if you like watching " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " humiliating someone on national television."
                ElseIf iR = 2 Then
                    sComment2 = "It will be tough sledding for anyone going up against " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " in the tournament and I definitely do not see an upset happening in the opening round."
                ElseIf iR = 3 Then
                    sComment2 = "Is it possible " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " could lose? Sure, it is March and anything can happen but I just do not think it is likely to happen."
                ElseIf iR = 4 Then
                    sComment2 = TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is going to roll here and it probably will not be close either."
                ElseIf iR = 5 Then
                    ' Templates that name a player use the depth-chart pick from GetBestPlayer,
                    ' looked up through PlayerList.
                    sComment2 = "I do not know who is going to stop " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " of " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " in this game so they should have a pretty easy night."
                ElseIf iR = 6 Then
                    sComment2 = "On paper this one looks like a blowout and I am confident it will look like one on TV too!"
                ElseIf iR = 7 Then
                    sComment2 = "It was nice " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " could make it into the tournament. Too bad it will be a very short stay for them."
                ElseIf iR = 8 Then
                    sComment2 = "Look, it might not look like much of a matchup on paper but you never know - Cinderella has to show up sometime and this could be the game."
                ElseIf iR = 9 Then
                    sComment2 = "I hope that the fans from " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " only booked a one night stay. They will not be making it to the weekend."
                Else
                    sComment2 = "Say what you want but I think that " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is going to put a hurting on those guys - big time!"
                End If
            ElseIf iHome(iNextGame, 2) <= 4 Then
                ' Seeds 3 and 4 land in this band; for example, a 3 seed against a 14 seed.
                If iR = 1 Then
                    sComment2 = "Sometimes you are tempted to be contrarian and pick an upset just because but this is not the game for that. " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & ". is tough as nails and " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " is not going to let his team go home early."
                ElseIf iR = 2 Then
                    sComment2 = "I gotta say that when I look at these teams my pick is " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & ". I think they will be able to win this one without much trouble."
                ElseIf iR = 3 Then
                    sComment2 = "This one might look like a one-sided affair but when it comes to the tournament anything can happen and you KNOW there is going to be a big seed going home early."
                ElseIf iR = 4 Then
                    sComment2 = "Everyone is always looking for the big upset in round one. Well...this is not it. " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is a lock in this game."
                ElseIf iR = 5 Then
                    sComment2 = "In my opinion not enough people talk about " & PlayerList.Item(iP2).GetFirstName & " " & PlayerList.Item(iP2).GetLastName & " from " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & ". I think if he gets going they could pull off an upset here."
                ElseIf iR = 6 Then
                    ' PPG is read from CurrentStatsList with the same player id and formatted to
                    ' one decimal; for example, 17.46 shows as 17.5.
                    sComment2 = PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " from " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " averages " & Format(CurrentStatsList.Item(iP1).PPG, "0.0") & " points per game this year and I just do not see how " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " can limit him enough to win this game."
                ElseIf iR = 7 Then
                    sComment2 = "I want to believe in " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & ". They have a loyal fan base that is going to travel to this game and support them but I just think " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is too tough here."
                ElseIf iR = 8 Then
                    sComment2 = "It is March...there is magic, madness and for one game I think " & PlayerList.Item(iP2).GetFirstName & " " & PlayerList.Item(iP2).GetLastName & " can put " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " on his back and make this upset happen!"
                ElseIf iR = 9 Then
                    sComment2 = "There are no gimmies in the tournament. " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " may be an underdog here but sometimes underdogs have sharp bites."
                Else
                    sComment2 = "Not a great matchup but still a decent one. I think " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " will keep it close and make a game out of it at least."
                End If
            ElseIf iHome(iNextGame, 2) <= 6 Then
                ' Seeds 5 and 6, where play-in winners given a 12 seed also end up.
                If iR = 1 Then
                    sComment2 = "Did someone say upset? Every year we see a " & iHome(iNextGame, 2) & " seed or two get upset in round one. This could be that upset."
                ElseIf iR = 2 Then
                    sComment2 = "This is a dangerous matchup for " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & ". They are the higher seed but that does not mean anything once the ball goes up."
                ElseIf iR = 3 Then
                    sComment2 = "Wow, this is a nice matchup. I am looking forward to this one because you never know when an upset will happen and I think " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is able to be knocked off."
                ElseIf iR = 4 Then
                    sComment2 = "I think everyone is underestimating " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & ". In my opinion they are a seed too low and I think they can make a nice run here."
                ElseIf iR = 5 Then
                    sComment2 = "I am really looking forward to watching " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " and " & PlayerList.Item(iP2).GetFirstName & " " & PlayerList.Item(iP2).GetLastName & " duel it out in this one. Whichever guy shows up bigger...that is who I think is going to get the W in this matchup."
                ElseIf iR = 6 Then
                    sComment2 = "This is where you get the seeds that are most dangerous for an upset. " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " is led by " & PlayerList.Item(iP2).GetFirstName & " " & PlayerList.Item(iP2).GetLastName & " and he plays with a ton of heart. I think he can will his team to an upset here."
                ElseIf iR = 7 Then
                    sComment2 = "I know, I know. This has been a popular upset pick but I just do not agree. " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " and the rest of the " & TeamList.Item(iHome(iNextGame, 1)).GetMascotName & " are well-coached and will be ready for this game."
                ElseIf iR = 8 Then
                    sComment2 = "This one is intriguing. " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " and " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " will keep it close I think. We could have a fantastic finish here!"
                ElseIf iR = 9 Then
                    sComment2 = "I have been studying this matchup but I just do not see how" & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " is going to slow down " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " from " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & ". He averages " & Format(CurrentStatsList.Item(iP1).PPG, "0.0") & " points per game and I expect him to put up even bigger numbers in a game like this."
                Else
                    sComment2 = "I know some people are going to see this game and think upset but I think " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is going to be too well prepared to slip up in this one."
                End If
            Else
                ' Any home seed of 7 or more lands here, for example an 8-9 game.
                If iR = 1 Then
                    sComment2 = "An interesting matchup for sure. " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & "? " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & "? Flip a coin and pick a winner."
                ElseIf iR = 2 Then
                    sComment2 = "When you are looking at seeds in this range its really a toss up. These teams are pretty equal and I think either one can pull it out."
                ElseIf iR = 3 Then
                    sComment2 = "Mark this down..." & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & " will pull the upset here. It is not a huge upset but an upset nonetheless."
                ElseIf iR = 4 Then
                    sComment2 = "I do not think you are going to find two more evenly matched teams than " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " and " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & ". Should be a good one."
                ElseIf iR = 5 Then
                    sComment2 = "One of my favorite players is " & PlayerList.Item(iP2).GetFirstName & " " & PlayerList.Item(iP2).GetLastName & " from " & TeamList.Item(iAway(iNextGame, 1)).GetSchoolName & ". He is what college basketball is all about and I think he is going to shine on this stage and lead his team to a win here."
                ElseIf iR = 6 Then
                    sComment2 = "I just can not go against " & PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " and the rest of the " & TeamList.Item(iHome(iNextGame, 1)).GetMascotName & " in this game. They play hard, they are physical and I do not see them going down without a fight."
                ElseIf iR = 7 Then
                    sComment2 = "I love these matchups in March. You have two teams who are pretty even in talent and they are just going to go out there and battle for 40 minutes. Either team can win this game."
                ElseIf iR = 8 Then
                    sComment2 = "This game comes down to one thing. Fight. Who has more of it? I think " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " is going to come out on top but only if they show more fight."
                ElseIf iR = 9 Then
                    sComment2 = PlayerList.Item(iP1).GetFirstName & " " & PlayerList.Item(iP1).GetLastName & " has had a great season for " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " and I do not think he is ready for it to end. I like the " & TeamList.Item(iHome(iNextGame, 1)).GetMascotName & " in this one!"
                Else
                    sComment2 = "I do not know if I would call " & TeamList.Item(iHome(iNextGame, 1)).GetSchoolName & " a true favorite here but I still think they are going to be able to take care of business in this one."
                End If
            End If

            ' The first comment goes out now; sComment2 waits for the caller.
            g_webUI.executeJavaScript("showSSToast1('" & Replace(Replace(sComment, "\", "\\"), "'", "\'") & "')")
        ElseIf iNextGame = 33 Then
            ' Closing step: fixed lines for both toasts.
            sComment = "That wraps things up here, folks."
            sComment2 = "It will be another exciting tournament this year for sure!"
            g_webUI.executeJavaScript("showSSToast1('" & Replace(Replace(sComment, "\", "\\"), "'", "\'") & "')")
        End If


        ' Only step 33 returns N; every other step returns Y, including any call after 33.
        If iNextGame = 33 Then
            di.Add("proceed", "N")
        Else
            di.Add("proceed", "Y")
        End If
        ' sComment2 is also returned, so the caller has the text without another call.
        di.Add("othercomment", sComment2)
        Return di
    End Function
    ''' <summary>
    ''' Shows the second comment left by the latest loadShowGame in the second toast.
    ''' </summary>
    Public Function loadSecondComment(webui As WebUI, jsonObj As Object)
        ' Escaped in the same order as the first toast, because team and player names are built
        ' into sComment2.
        g_webUI.executeJavaScript("showSSToast2('" & Replace(Replace(sComment2, "\", "\\"), "'", "\'") & "')")
        Return Nothing
    End Function
    ''' <summary>
    ''' Ends the show and leaves the page. It returns Nothing.
    ''' </summary>
    Public Function loadEndShow(webui As WebUI, jsonObj As Object)
        ' Asks for the back stack to be emptied before navigating away.
        EmptyBackStack = True

        ' NO is recorded as both the active and the last form.
        sActiveForm = "NO"
        sLastForm = sActiveForm
        ' The destination depends on UserLoaded: a positive id whose coach has a team goes to the
        ' dashboard, and one without a team goes to the office page. A value of 0 goes to the
        ' commishoffice page, and a negative value leaves without navigating.
        If UserLoaded > 0 Then
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                webui.GoToPage("html/dashboard.html", True)
            Else
                webui.GoToPage("html/office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            webui.GoToPage("html/commishoffice.html", True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the second comment for play-in step iType, in the order used by loadShowGame: 1 and
    ''' 2 for the first two games, 3 for the third, and any other value for the final game.
    ''' </summary>
    Private Function GetPlayInComment(iType As Integer) As String
        Dim sComment As String
        Dim iR As Integer

        ' In each set, iR 1 to 4 pick fixed lines and any other value picks the last.
        If iType = 1 Then
            iR = RandomRange(1, 5)
            If iR = 1 Then
                sComment = "I think you mean the chance to get destroyed in the first round on national television."
            ElseIf iR = 2 Then
                sComment = "This one should be interesting. The teams are pretty evenly matched and it should be a close one."
            ElseIf iR = 3 Then
                sComment = "The play-in game is good national exposure for these two schools. However, no matter who wins neither one of them is going to beat a top seed."
            ElseIf iR = 4 Then
                sComment = "So is this the matchup of the worst of the best or the best of the worst? Oh well, at least it should be a close game."
            Else
                sComment = "We have seen a 16 seed upset a number 1 before but in reality the chance of that happening is very, very low so probably not going to be a long run for either team."
            End If
        ElseIf iType = 2 Then
            iR = RandomRange(1, 5)
            If iR = 1 Then
                sComment = "I am really happy for these kids on both teams. The play-in game allows extra schools to experience the magic of March even though it will be short lived."
            ElseIf iR = 2 Then
                sComment = "This is a fun way to kick off the tournament. At least one of these two teams will get to celebrate a victory in March before getting blown out in round one."
            ElseIf iR = 3 Then
                sComment = "I know this much...both of these teams are going to play their butts off in this one. It will be a great game with the prize of getting into the field of 64."
            ElseIf iR = 4 Then
                sComment = "Do I think either of these teams will win in round one? No...but it is March and anything is possible and these two teams will definitely battle for that chance."
            Else
                sComment = "The loser goes home before entering the field of 64...the winner goes home after round 1. Either way, they are both going to be losers at the end of the day."
            End If
        ElseIf iType = 3 Then
            ' Set for the first of the two games whose winner takes a 12 seed.
            iR = RandomRange(1, 5)
            If iR = 1 Then
                sComment = "I am going to keep a close eye on the winner of this one. We know the 12 seeds are always dangerous in the tournament."
            ElseIf iR = 2 Then
                sComment = "This one should be interesting. The teams are pretty evenly matched and it should be a close one."
            ElseIf iR = 3 Then
                sComment = "You have to wonder if the winner will be able to pull a first round upset after having to play a game just to get into the field of 64."
            ElseIf iR = 4 Then
                sComment = "I am excited for this one. We have got two teams who probably would have been left out in the previous format so we will see who wants it more and can earn their way in."
            Else
                sComment = "If there is one thing I know about March it is beware the 12 seed. Whoever wins this game is going to make for a dangerous opponent in round one."
            End If
        Else
            ' Any iType other than 1, 2 or 3 uses this set, which loadShowGame reaches with 4.
            iR = RandomRange(1, 5)
            If iR = 1 Then
                sComment = "This is what March is all about. Two teams battling to get into the field of 64. I love it and cannot wait for this game!"
            ElseIf iR = 2 Then
                sComment = "I actually think this game is an advantage to the winner. They get to go into the field of 64 with a recent win under their belt and will be ready to face a team that has been idle."
            ElseIf iR = 3 Then
                sComment = "I am not sure if either of these teams were really worthy of making the tournament but one of them is going to get a shot as a 12 seed and could make some noise if they get hot."
            ElseIf iR = 4 Then
                sComment = "You have two teams who were right on the bubble so this is going to be a close game with a lot at stake. Definitely will be worth watching."
            Else
                sComment = "I know this much...at least we are going to see a competitive game here because neither team wants to see their season end in the play-in game."
            End If
        End If
        ' Every branch assigns sComment, so a string is always returned.
        Return sComment

    End Function
    ''' <summary>
    ''' Returns the PlayerID of the starter with the most Credits among depth chart slots 1 to 5. It
    ''' returns 0 when iTeam is not positive or when no listed starter has more than 0 Credits.
    ''' </summary>
    Private Function GetBestPlayer(iTeam As Integer) As Integer
        Dim i As Integer
        Dim iCredit As Integer = 0
        Dim iPlayer As Integer = 0

        If iTeam > 0 Then
            ' The strict > keeps the earlier slot on ties; for example, Credits of 3, 7, 7, 2 and
            ' 0 give the player in slot 2.
            For i = 1 To 5
                ' A slot value of 0 is skipped.
                If TeamList.Item(iTeam).GetDepthChart(i) > 0 Then
                    With PlayerList.Item(TeamList.Item(iTeam).GetDepthChart(i))
                        If .Credits > iCredit Then
                            iCredit = .Credits
                            iPlayer = .PlayerID
                        End If
                    End With
                End If
            Next i
        End If

        ' 0 here means no player was picked.
        Return iPlayer

    End Function
End Class
