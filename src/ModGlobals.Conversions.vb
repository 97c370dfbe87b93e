' Turns the game's integer codes into display text and runs two season-stage jobs. Day numbers
' count from 1 on May 1 of the season year. The date converters map a day to month and day with
' one shared month table, and show January to April in the following year. GetToday and GetStage
' both read League.GameDate. MakeSummerEmails inserts the day-56 summer travel and skip-summer
' rows into per-coach and commissioner databases, and GetRecruitingRanks rebuilds the module-level
' RR arrays of recruiting totals and sorts them by weighted credits.
Imports ElectricUI.Au.DataAccess
Imports System.Threading
Imports Steamworks
Imports System.Data.SQLite
Imports System

Partial Module ModGlobals

    'Recruiting Ranks

    Public Sub MakeSummerEmails()
        ' Sends the day-56 emails by inserting rows into the Emails table. Each human coach gets a
        ' summer travel note in their own database, and the commissioner database gets one note
        ' for running the stage. Skip-summer offers go to qualifying coaches in a single-player
        ' league, or once to the commissioner in a multiplayer league. Each insert builds a fresh
        ' parameter list whose names match the placeholders in sSQL.
        Dim sSQL As String
        Dim sMessage As String
        Dim intCount As Integer
        Dim i As Integer
        Dim parms As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        intCount = CoachList.Count

        'Loop through all of the coaches and see if they are human. Send summer email.
        For i = 1 To intCount
            ' Only human coaches get mail; AI coaches are passed over in both loops.
            If CoachList(i).IsHuman Then
                ' A coach with a team signs off with the school name looked up in TeamList by
                ' TeamID. A coach with TeamID 0 or lower gets the same text without the signature
                ' line.
                If CoachList.Item(i).TeamID > 0 Then
                    sMessage = "Coach - With the summer camps rapidly approaching we need to be able to book transportation and hotels for you and your coaches if you are planning on attending any of the summer camps. Please click the button in the left side menu to confirm your travel plans.<br><br>Also be sure that before you go to the camps that you assign recruits to your watch list. If those recruits are at the camp you will be notified afterwards and get extra scouting notes on them.<br><br><br>Athletic Director<br>" & TeamList.Item(CoachList(i).TeamID).GetSchoolName
                Else
                    sMessage = "Coach - With the summer camps rapidly approaching we need to be able to book transportation and hotels for you and your coaches if you are planning on attending any of the summer camps. Please click the button in the left side menu to confirm your travel plans.<br><br>Also be sure that before you go to the camps that you assign recruits to your watch list. If those recruits are at the camp you will be notified afterwards and get extra scouting notes on them."
                End If

                ' parms is rebuilt for every coach because the variable is reused across the loop;
                ' adding to the old list would repeat every parameter name.
                parms = New List(Of insertParameterSQLite)
                parms.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                parms.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Summer Travel Schedule"})
                parms.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
                ' Day 56 is the day GetStage reports as SUMMER TRAVEL, so the row is dated to that
                ' stage.
                parms.Add(New insertParameterSQLite With {.name = "@Day", .value = 56})
                parms.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(i).CoachID})
                parms.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                parms.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                parms.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                parms.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                parms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(i).TeamID})
                ' The Type value tags the row; the commissioner copy below uses a different tag,
                ' summerschedrun.
                parms.Add(New insertParameterSQLite With {.name = "@Type", .value = "summersched"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The row goes into the coach's own database, picked from g_ownerDB by the coach
                ' ID converted to Short.
                g_ownerDB(CShort(CoachList(i).CoachID)).preparedInsert(sSQL, parms, Nothing)

                ' The sound plays only for the coach whose game is currently loaded; other human
                ' coaches get the row silently.
                If CoachList(i).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next

        ' This commissioner message is written unconditionally, even when no coach is human, with
        ' CoachID and TeamID both 0.
        sMessage = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office.<br><br>To run the summer travel stage click the button in the left side menu."


        parms = New List(Of insertParameterSQLite)
        parms.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        parms.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Summer Travel Schedule"})
        parms.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
        parms.Add(New insertParameterSQLite With {.name = "@Day", .value = 56})
        parms.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
        parms.Add(New insertParameterSQLite With {.name = "@Type", .value = "summerschedrun"})
        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        ' This row goes to g_commishDB rather than to a coach database.
        g_commishDB.preparedInsert(sSQL, parms, Nothing)

        intCount = CoachList.Count

        'Loop through all of the coaches and see if they wish to skip the summer.
        For i = 1 To intCount
            If CoachList(i).IsHuman Then
                ' A coach with a team receives the skip offer only when Level equals 1. A coach
                ' with a team at any other Level fails both this test and the TeamID = 0 branch,
                ' so that coach gets nothing.
                If CoachList.Item(i).TeamID > 0 And CoachList.Item(i).Level = 1 Then
                    ' In a multiplayer league no per-coach skip offer is written; the single
                    ' commissioner offer after the loop stands in for them.
                    If League.IsMPLeague = False Then
                        sMessage = "Looking to get right to the season? I understand completely. There are three options below to skip a portion or all of the summer. If you click one of the buttons below we will put the AI temporarily in control of your team. The AI will make all decisions attending summer camps and recruiting (and possibly setting up the schedule and redshirting decisions) and then will return control to you at the chosen point.<br><br>WARNING : If you choose to skip the summer do NOT click anything while the game is progressing until you have reached the chosen date to regain control."

                        parms = New List(Of insertParameterSQLite)
                        parms.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                        parms.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Skip The Summer?"})
                        parms.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
                        parms.Add(New insertParameterSQLite With {.name = "@Day", .value = 56})
                        parms.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        parms.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(i).TeamID})
                        parms.Add(New insertParameterSQLite With {.name = "@Type", .value = "skipsummer"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CShort(CoachList.Item(i).CoachID)).preparedInsert(sSQL, parms, Nothing)
                    End If
                ElseIf CoachList.Item(i).TeamID = 0 Then
                    ' Coaches with TeamID 0 get the same single-player offer whatever their Level.
                    If League.IsMPLeague = False Then
                        sMessage = "Looking to get right to the season? I understand completely. There are three options below to skip a portion or all of the summer. If you click one of the buttons below we will put the AI temporarily in control of your team. The AI will make all decisions attending summer camps and recruiting (and possibly setting up the schedule and redshirting decisions) and then will return control to you at the chosen point.<br><br>WARNING : If you choose to skip the summer do NOT click anything while the game is progressing until you have reached the chosen date to regain control."

                        parms = New List(Of insertParameterSQLite)
                        parms.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                        parms.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Skip The Summer?"})
                        parms.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
                        parms.Add(New insertParameterSQLite With {.name = "@Day", .value = 56})
                        parms.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        parms.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        parms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(i).TeamID})
                        parms.Add(New insertParameterSQLite With {.name = "@Type", .value = "skipsummer"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CShort(CoachList.Item(i).CoachID)).preparedInsert(sSQL, parms, Nothing)
                    End If

                    ' In the skip-summer loop, only this TeamID 0 branch plays the email sound for
                    ' the loaded coach.
                    If CoachList.Item(i).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            End If
        Next

        ' A multiplayer league gets one skip-summer row in the commissioner database, worded for
        ' AI control of all teams, with CoachID and TeamID 0.
        If League.IsMPLeague = True Then
            sMessage = "Looking to get right to the season? I understand completely. There are three options below to skip a portion or all of the summer. If you click one of the buttons below we will put the AI temporarily in control of all teams. The AI will make all decisions on attending summer camps and recruiting (and possibly setting up the schedule and redshirting decisions) and then will return control to you at the chosen point.<br><br>WARNING : If you choose to skip the summer do NOT click anything while the game is progressing until you have reached the chosen date to regain control."

            parms = New List(Of insertParameterSQLite)
            parms.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            parms.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Skip The Summer?"})
            parms.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
            parms.Add(New insertParameterSQLite With {.name = "@Day", .value = 56})
            parms.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            parms.Add(New insertParameterSQLite With {.name = "@Type", .value = "skipsummer"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, parms, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the recruiting ranking tables from every signed or verbally committed recruit. For
    ''' each team slot it counts recruits in RRRecruits, sums weighted credit potential in RRCreds
    ''' and tallies stars in RRStars. Columns 1 to 5 hold GetWSSNRank(1) bands, and column 6 counts
    ''' any positive GetNationalRank(1). It then sorts RRCreds in descending order and moves RRTeam
    ''' alongside. RRLastDate records the game date of the rebuild.
    ''' </summary>
    Public Sub GetRecruitingRanks()

        ' intStarTemp holds a credit total while two slots swap.
        Dim intStarTemp As Integer
        Dim intTeamTemp As Integer
        Dim i As Integer
        Dim j As Integer
        Dim tempRecruit As clsRecruit

        'Set the Recruiting Ranking Last Update Date.
        RRLastDate = League.GameDate

        'Reset the arrays.
        For i = 1 To TeamList.Count
            ' Every slot from 1 to TeamList.Count is zeroed first, so each call recounts from
            ' scratch instead of adding to the last run's totals.
            RRCreds(i) = 0
            RRRecruits(i) = 0
            ' RRTeam starts as the team ID at each list position. The sort below carries it along
            ' with RRCreds, so a sorted slot still names the team that owns those credits.
            RRTeam(i) = TeamList.Item(i).TeamID
            For j = 1 To 6
                RRStars(i, j) = 0
            Next
        Next

        'Loopp through all of the recruits.
        For i = 1 To RecruitList.Count
            ' Only a signed or verbal recruit adds to the totals, in the slot numbered by
            ' CommittedTeam. A recruit who is both signed and verbal still counts once.
            tempRecruit = RecruitList.Item(i)
            'If the player is committed and signed of verbal then add them to the totals.
            If tempRecruit.Signed = True Or tempRecruit.Verbal = True Then
                'Credit it to the team that the player is committed to.
                RRRecruits(tempRecruit.CommittedTeam) = RRRecruits(tempRecruit.CommittedTeam) + 1
                'Add the creds.
                If tempRecruit.CreditsPot >= 1000 Then
                    ' Credit potential is weighted in bands of 200. From 1000 up it counts in
                    ' full; lower bands count at 90, 80, 70, 60 and 50 percent. Int drops the
                    ' fraction, so 850 adds 765 and 199 adds Int(99.5) = 99.
                    RRCreds(tempRecruit.CommittedTeam) = RRCreds(tempRecruit.CommittedTeam) + tempRecruit.CreditsPot
                ElseIf tempRecruit.CreditsPot >= 800 Then
                    RRCreds(tempRecruit.CommittedTeam) = CInt(RRCreds(tempRecruit.CommittedTeam) + Int(tempRecruit.CreditsPot * 0.9))
                ElseIf tempRecruit.CreditsPot >= 600 Then
                    RRCreds(tempRecruit.CommittedTeam) = CInt(RRCreds(tempRecruit.CommittedTeam) + Int(tempRecruit.CreditsPot * 0.8))
                ElseIf tempRecruit.CreditsPot >= 400 Then
                    RRCreds(tempRecruit.CommittedTeam) = CInt(RRCreds(tempRecruit.CommittedTeam) + Int(tempRecruit.CreditsPot * 0.7))
                ElseIf tempRecruit.CreditsPot >= 200 Then
                    RRCreds(tempRecruit.CommittedTeam) = CInt(RRCreds(tempRecruit.CommittedTeam) + Int(tempRecruit.CreditsPot * 0.6))
                Else
                    RRCreds(tempRecruit.CommittedTeam) = CInt(RRCreds(tempRecruit.CommittedTeam) + Int(tempRecruit.CreditsPot * 0.5))
                End If


                'Add to Webster Stars
                If tempRecruit.GetWSSNRank(1) > 0 Then
                    ' Star bands by GetWSSNRank(1) are 1-25 five stars, 26-125 four, 126-400
                    ' three, 401-800 two and above 800 one. For example, rank 130 adds to column
                    ' 3. A rank of 0 or below counts in no column.
                    If tempRecruit.GetWSSNRank(1) <= 25 Then
                        'Add five star
                        RRStars(tempRecruit.CommittedTeam, 5) = RRStars(tempRecruit.CommittedTeam, 5) + 1
                    ElseIf tempRecruit.GetWSSNRank(1) <= 125 Then
                        'Add four star
                        RRStars(tempRecruit.CommittedTeam, 4) = RRStars(tempRecruit.CommittedTeam, 4) + 1
                    ElseIf tempRecruit.GetWSSNRank(1) <= 400 Then
                        'Add Three star
                        RRStars(tempRecruit.CommittedTeam, 3) = RRStars(tempRecruit.CommittedTeam, 3) + 1
                    ElseIf tempRecruit.GetWSSNRank(1) <= 800 Then
                        'Add two star
                        RRStars(tempRecruit.CommittedTeam, 2) = RRStars(tempRecruit.CommittedTeam, 2) + 1
                    Else
                        'Add one star
                        RRStars(tempRecruit.CommittedTeam, 1) = RRStars(tempRecruit.CommittedTeam, 1) + 1
                    End If
                End If

                'Add to National Star
                If tempRecruit.GetNationalRank(1) > 0 Then
                    ' Column 6 is a count, not a star level. Any recruit with a positive
                    ' GetNationalRank(1) adds one here, on top of any band column above.
                    RRStars(tempRecruit.CommittedTeam, 6) = RRStars(tempRecruit.CommittedTeam, 6) + 1
                End If
            End If
            tempRecruit = Nothing
        Next

        'Organize by Creds.
        For j = 1 To TeamList.Count
            ' Bubble sort: TeamList.Count passes over adjacent pairs, each pass moving a larger
            ' credit total upward. The strict less-than leaves tied teams in their current order.
            ' For example, RRCreds 300 then 500 swap to 500, 300, and their RRTeam entries swap
            ' with them.
            For i = 1 To TeamList.Count - 1
                If RRCreds(i) < RRCreds(i + 1) Then
                    intStarTemp = RRCreds(i)
                    RRCreds(i) = RRCreds(i + 1)
                    RRCreds(i + 1) = intStarTemp

                    intTeamTemp = RRTeam(i)
                    RRTeam(i) = RRTeam(i + 1)
                    RRTeam(i + 1) = intTeamTemp
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Maps a 0-12 grade scale to letters, from 12 as A+ down through the plus, plain and minus
    ''' grades to 0 as F; for example, 7 gives B-. Values outside 0-12, including negatives, give X.
    ''' </summary>
    Public Function ConvertToLetter(intNumber As Integer) As String
        If intNumber = 12 Then
            ConvertToLetter = "A+"
        ElseIf intNumber = 11 Then
            ConvertToLetter = "A"
        ElseIf intNumber = 10 Then
            ConvertToLetter = "A-"
        ElseIf intNumber = 9 Then
            ConvertToLetter = "B+"
        ElseIf intNumber = 8 Then
            ConvertToLetter = "B"
        ElseIf intNumber = 7 Then
            ConvertToLetter = "B-"
        ElseIf intNumber = 6 Then
            ConvertToLetter = "C+"
        ElseIf intNumber = 5 Then
            ConvertToLetter = "C"
        ElseIf intNumber = 4 Then
            ConvertToLetter = "C-"
        ElseIf intNumber = 3 Then
            ConvertToLetter = "D+"
        ElseIf intNumber = 2 Then
            ConvertToLetter = "D"
        ElseIf intNumber = 1 Then
            ConvertToLetter = "D-"
        ElseIf intNumber = 0 Then
            ConvertToLetter = "F"
        Else
            ConvertToLetter = "X"
        End If
    End Function

    ''' <summary>
    ''' Maps position codes 1-5 to PG, SG, SF, PF and C. Any other value returns an empty string,
    ''' while ConvertFullPosition returns X.
    ''' </summary>
    Public Function ConvertPosition(intPos As Integer) As String
        If intPos = 1 Then
            ConvertPosition = "PG"
        ElseIf intPos = 2 Then
            ConvertPosition = "SG"
        ElseIf intPos = 3 Then
            ConvertPosition = "SF"
        ElseIf intPos = 4 Then
            ConvertPosition = "PF"
        ElseIf intPos = 5 Then
            ConvertPosition = "C"
        Else
            ConvertPosition = ""
        End If
    End Function

    ''' <summary>
    ''' Collapses positions into three groups: 1 and 2 become G, 3 and 4 become F, and 5 becomes C.
    ''' Other values give an empty string.
    ''' </summary>
    Public Function ConvertShortPosition(intPos As Integer) As String
        If intPos = 1 Then
            ConvertShortPosition = "G"
        ElseIf intPos = 2 Then
            ConvertShortPosition = "G"
        ElseIf intPos = 3 Then
            ConvertShortPosition = "F"
        ElseIf intPos = 4 Then
            ConvertShortPosition = "F"
        ElseIf intPos = 5 Then
            ConvertShortPosition = "C"
        Else
            ConvertShortPosition = ""
        End If
    End Function

    ''' <summary>
    ''' Uses the same grouping as ConvertShortPosition but spells the words out, and returns X for
    ''' values outside 1-5.
    ''' </summary>
    Public Function ConvertFullPosition(intPos As Integer) As String
        If intPos = 1 Then
            ConvertFullPosition = "Guard"
        ElseIf intPos = 2 Then
            ConvertFullPosition = "Guard"
        ElseIf intPos = 3 Then
            ConvertFullPosition = "Forward"
        ElseIf intPos = 4 Then
            ConvertFullPosition = "Forward"
        ElseIf intPos = 5 Then
            ConvertFullPosition = "Center"
        Else
            ConvertFullPosition = "X"
        End If
    End Function

    ''' <summary>
    ''' Maps class years 1-4 to FR, SO, JR and SR. Year 5 also shows SR, so a fifth-year player
    ''' reads as a senior. Other values give X.
    ''' </summary>
    Public Function ConvertToYear(intYear As Integer) As String
        If intYear = 1 Then
            ConvertToYear = "FR"
        ElseIf intYear = 2 Then
            ConvertToYear = "SO"
        ElseIf intYear = 3 Then
            ConvertToYear = "JR"
        ElseIf intYear = 4 Then
            ConvertToYear = "SR"
        ElseIf intYear = 5 Then
            ConvertToYear = "SR"
        Else
            ConvertToYear = "X"
        End If

    End Function

    ''' <summary>
    ''' Full-word form of ConvertToYear with the same mapping: 4 and 5 both give Senior, and
    ''' anything outside 1-5 gives X.
    ''' </summary>
    Public Function ConvertFullYear(intYear As Integer) As String
        If intYear = 1 Then
            ConvertFullYear = "Freshman"
        ElseIf intYear = 2 Then
            ConvertFullYear = "Sophomore"
        ElseIf intYear = 3 Then
            ConvertFullYear = "Junior"
        ElseIf intYear = 4 Or intYear = 5 Then
            ConvertFullYear = "Senior"
        Else
            ConvertFullYear = "X"
        End If
    End Function

    ''' <summary>
    ''' Turns a game day number into month/day/year. Day 1 is May 1, and each branch subtracts the
    ''' days before that month: 31, 61, 92, 123, 153, 184, 214, 245, 276, 304 and 335. May to
    ''' December carry League.SeasonID and January to April carry SeasonID + 1; for example, day 250
    ''' gives 250 - 245 = 5, so 1/5/SeasonID + 1.
    ''' </summary>
    Public Function ConvertDate(intDay As Integer) As String
        Dim bInYear2 As Boolean = False
        Dim intMonth As Integer
        Dim intDate As Integer

        If intDay > 0 Then
            If intDay <= 31 Then
                intDate = intDay
                intMonth = 5
            ElseIf intDay <= 61 Then

                intDate = intDay - 31
                intMonth = 6
            ElseIf intDay <= 92 Then

                intDate = intDay - 61
                intMonth = 7
            ElseIf intDay <= 123 Then

                intDate = intDay - 92
                intMonth = 8
            ElseIf intDay <= 153 Then

                intDate = intDay - 123
                intMonth = 9
            ElseIf intDay <= 184 Then

                intDate = intDay - 153
                intMonth = 10
            ElseIf intDay <= 214 Then

                intDate = intDay - 184
                intMonth = 11
            ElseIf intDay <= 245 Then

                intDate = intDay - 214
                intMonth = 12
            ElseIf intDay <= 276 Then

                intDate = intDay - 245
                intMonth = 1
            ElseIf intDay <= 304 Then

                intDate = intDay - 276
                intMonth = 2
            ElseIf intDay <= 335 Then

                intDate = intDay - 304
                intMonth = 3
            ElseIf intDay > 365 Then
                ' Days past 365 are read as May of the following year. Day 370 gives intDate 5 and
                ' sets bInYear2, so the result is 5/5/SeasonID + 1. This test comes before the
                ' April Else, so days 336-365 stay April 1-30.
                intDate = intDay - 365
                intMonth = 5
                bInYear2 = True
            Else

                intDate = intDay - 335
                intMonth = 4
            End If

            ' bInYear2 is needed because month 5 on its own would pick SeasonID. With the flag
            ' set, a year-two May uses SeasonID + 1, like January to April.
            If intMonth >= 5 And bInYear2 = False Then
                ConvertDate = CStr(intMonth) & "/" & CStr(intDate) & "/" & CStr(League.SeasonID)
            Else
                ConvertDate = CStr(intMonth) & "/" & CStr(intDate) & "/" & CStr(League.SeasonID + 1)
            End If

        Else
            ' A zero or negative day returns a single space rather than an empty string.
            ConvertDate = " "
        End If
    End Function

    ''' <summary>
    ''' Uses the same month table as ConvertDate but returns only month/day with no year. Every day
    ''' above 335 takes the April branch.
    ''' </summary>
    Public Function ConvertShortDate(intDay As Integer) As String
        Dim intMonth As Integer
        Dim intDate As Integer

        If intDay > 0 Then
            If intDay <= 31 Then
                intDate = intDay
                intMonth = 5
            ElseIf intDay <= 61 Then

                intDate = intDay - 31
                intMonth = 6
            ElseIf intDay <= 92 Then

                intDate = intDay - 61
                intMonth = 7
            ElseIf intDay <= 123 Then

                intDate = intDay - 92
                intMonth = 8
            ElseIf intDay <= 153 Then

                intDate = intDay - 123
                intMonth = 9
            ElseIf intDay <= 184 Then

                intDate = intDay - 153
                intMonth = 10
            ElseIf intDay <= 214 Then

                intDate = intDay - 184
                intMonth = 11
            ElseIf intDay <= 245 Then

                intDate = intDay - 214
                intMonth = 12
            ElseIf intDay <= 276 Then

                intDate = intDay - 245
                intMonth = 1
            ElseIf intDay <= 304 Then

                intDate = intDay - 276
                intMonth = 2
            ElseIf intDay <= 335 Then

                intDate = intDay - 304
                intMonth = 3
            Else
                intDate = intDay - 335
                intMonth = 4
            End If

            ' Day 40 gives 40 - 31 = 9 in June, so the result is 6/9 with no zero padding.
            ConvertShortDate = CStr(intMonth) & "/" & CStr(intDate)

        Else
            ConvertShortDate = " "
        End If
    End Function

    ''' <summary>
    ''' Spells out the month and adds the year: day 250 becomes January 5 and SeasonID + 1. bCaps
    ''' uppercases only the month name. A zero or negative day returns a single space.
    ''' </summary>
    Public Function ConvertFullDate(intDay As Integer, bCaps As Boolean) As String
        Dim intMonth As Integer
        Dim intDate As Integer
        Dim strMonth As String = " "

        If intDay > 0 Then
            If intDay <= 31 Then
                intDate = intDay
                intMonth = 5
            ElseIf intDay <= 61 Then

                intDate = intDay - 31
                intMonth = 6
            ElseIf intDay <= 92 Then

                intDate = intDay - 61
                intMonth = 7
            ElseIf intDay <= 123 Then

                intDate = intDay - 92
                intMonth = 8
            ElseIf intDay <= 153 Then

                intDate = intDay - 123
                intMonth = 9
            ElseIf intDay <= 184 Then

                intDate = intDay - 153
                intMonth = 10
            ElseIf intDay <= 214 Then

                intDate = intDay - 184
                intMonth = 11
            ElseIf intDay <= 245 Then

                intDate = intDay - 214
                intMonth = 12
            ElseIf intDay <= 276 Then

                intDate = intDay - 245
                intMonth = 1
            ElseIf intDay <= 304 Then

                intDate = intDay - 276
                intMonth = 2
            ElseIf intDay <= 335 Then

                intDate = intDay - 304
                intMonth = 3
            Else
                intDate = intDay - 335
                intMonth = 4
            End If

            ' The branches above always leave intMonth between 1 and 12, so one of these names
            ' always replaces strMonth's initial space.
            If intMonth = 1 Then
                strMonth = "January"
            ElseIf intMonth = 2 Then
                strMonth = "February"
            ElseIf intMonth = 3 Then
                strMonth = "March"
            ElseIf intMonth = 4 Then
                strMonth = "April"
            ElseIf intMonth = 5 Then
                strMonth = "May"
            ElseIf intMonth = 6 Then
                strMonth = "June"
            ElseIf intMonth = 7 Then
                strMonth = "July"
            ElseIf intMonth = 8 Then
                strMonth = "August"
            ElseIf intMonth = 9 Then
                strMonth = "September"
            ElseIf intMonth = 10 Then
                strMonth = "October"
            ElseIf intMonth = 11 Then
                strMonth = "November"
            ElseIf intMonth = 12 Then
                strMonth = "December"
            End If

            If bCaps Then
                strMonth = UCase(strMonth)
            End If

            ' This function has no year-two test, so every day above 335 lands in April of
            ' SeasonID + 1.
            If intMonth >= 5 Then
                ConvertFullDate = strMonth & " " & CStr(intDate) & ", " & CStr(League.SeasonID)
            Else
                ConvertFullDate = strMonth & " " & CStr(intDate) & ", " & CStr(League.SeasonID + 1)
            End If

        Else
            ConvertFullDate = " "
        End If
    End Function

    ''' <summary>
    ''' Builds a four-digit MMDD string from a day number; for example, day 40 becomes June 9, so
    ''' "0609". Day 0 returns "0501", the same as day 1, and a negative day returns "0".
    ''' </summary>
    Public Function ConvertLogDate(intDay As Integer) As String
        Dim intMonth As Integer
        Dim intDate As Integer

        If intDay > 0 Then
            If intDay <= 31 Then
                intDate = intDay
                intMonth = 5
            ElseIf intDay <= 61 Then

                intDate = intDay - 31
                intMonth = 6
            ElseIf intDay <= 92 Then

                intDate = intDay - 61
                intMonth = 7
            ElseIf intDay <= 123 Then

                intDate = intDay - 92
                intMonth = 8
            ElseIf intDay <= 153 Then

                intDate = intDay - 123
                intMonth = 9
            ElseIf intDay <= 184 Then

                intDate = intDay - 153
                intMonth = 10
            ElseIf intDay <= 214 Then

                intDate = intDay - 184
                intMonth = 11
            ElseIf intDay <= 245 Then

                intDate = intDay - 214
                intMonth = 12
            ElseIf intDay <= 276 Then

                intDate = intDay - 245
                intMonth = 1
            ElseIf intDay <= 304 Then

                intDate = intDay - 276
                intMonth = 2
            ElseIf intDay <= 335 Then

                intDate = intDay - 304
                intMonth = 3
            Else
                intDate = intDay - 335
                intMonth = 4
            End If

            ' Format$ with "00" pads single digits, so the month and the date are always two
            ' digits each.
            ConvertLogDate = (Format$(intMonth, "00")) & Format$(intDate, "00")
        ElseIf intDay = 0 Then
            ConvertLogDate = "0501"
        Else
            ConvertLogDate = "0"
        End If
    End Function

    ''' <summary>
    ''' Builds the weekday and full date for League.GameDate. dTemp is GameDate modulo 7, worked out
    ''' by flooring GameDate / 7. GameDate 10 gives iTemp 1 and dTemp 3, which is Tuesday, and any
    ''' multiple of 7 gives 0, which is Saturday.
    ''' </summary>
    Public Function GetToday() As String
        Dim sToday As String = ""
        Dim iTemp As Integer
        Dim dTemp As Integer
        Dim sDate As String

        iTemp = CInt(Int(League.GameDate / 7))
        dTemp = League.GameDate - (7 * iTemp)

        If dTemp = 1 Then   'Game date starts ad Sunday
            sToday = "Sunday"
        ElseIf dTemp = 2 Then
            sToday = "Monday"
        ElseIf dTemp = 3 Then
            sToday = "Tuesday"
        ElseIf dTemp = 4 Then
            sToday = "Wednesday"
        ElseIf dTemp = 5 Then
            sToday = "Thursday"
        ElseIf dTemp = 6 Then
            sToday = "Friday"
        ElseIf dTemp = 0 Then
            sToday = "Saturday"
        End If

        ' The date comes from ConvertFullDate without capitals, so GameDate 10 reads "Tuesday, May
        ' 10, " followed by SeasonID. At GameDate 0 the weekday is Saturday, but the date part is
        ' a single space.
        sDate = ConvertFullDate(League.GameDate, False)

        GetToday = sToday & ", " & sDate
    End Function


    ''' <summary>
    ''' Names the current stage from League.GameDate, and the ElseIf order matters. The single
    ''' listed days for budgeting, transfers, summer travel, recruiting, summer camp and scheduling
    ''' are checked before the catch-all GameDate &lt;= 190. Any other day up to 190, including 0
    ''' and below, reads PRACTICE/RECRUIT. After 190 only 316, 339, 344, 351, 358 and 365 get their
    ''' own names; every other day reads SEASON.
    ''' </summary>
    Public Function GetStage() As String

        GetStage = ""

        If League.GameDate = 1 Then
            GetStage = "BUDGETING"

        ElseIf League.GameDate = 22 Or League.GameDate = 26 Or League.GameDate = 29 Or League.GameDate = 33 Or League.GameDate = 36 Or League.GameDate = 40 Or League.GameDate = 43 Or League.GameDate = 47 Or League.GameDate = 50 Or League.GameDate = 53 Then
            GetStage = "TRANSFERS"

        ElseIf League.GameDate = 56 Then
            GetStage = "SUMMER TRAVEL"

        ElseIf League.GameDate = 57 Or League.GameDate = 70 Or League.GameDate = 77 Or League.GameDate = 78 Or League.GameDate = 91 Or League.GameDate = 92 Or League.GameDate = 99 Or League.GameDate = 106 Or League.GameDate = 113 Or League.GameDate = 120 Or League.GameDate = 127 Or League.GameDate = 134 Or League.GameDate = 148 Then
            GetStage = "RECRUITING"

        ElseIf League.GameDate = 65 Or League.GameDate = 68 Or League.GameDate = 72 Or League.GameDate = 75 Or League.GameDate = 86 Or League.GameDate = 89 Then
            GetStage = "SUMMER CAMP"

        ElseIf League.GameDate = 141 Then
            GetStage = "SCHEDULING"

        ElseIf League.GameDate <= 190 Then
            GetStage = "PRACTICE/RECRUIT"

        ElseIf League.GameDate = 316 Then
            GetStage = "SELECTION SHOW"

        ElseIf League.GameDate = 339 Then
            GetStage = "AWARDS"

        ElseIf League.GameDate = 344 Then
            GetStage = "COACH CAROUSEL"

        ElseIf League.GameDate = 351 Then
            GetStage = "STAFF HIRING"

        ElseIf League.GameDate = 358 Then
            GetStage = "YEAR END TASKS"

        ElseIf League.GameDate = 365 Then
            GetStage = "END SEASON"
        Else
            GetStage = "SEASON"
        End If

        ' Day 316 keeps SELECTION SHOW only when every game in ScheduleList(120) has a nonzero
        ' VisitorScore; a single zero score turns the stage back to SEASON. An empty
        ' ScheduleList(120) leaves bTemp True, so the name stays.
        If League.GameDate = 316 Then
            Dim bTemp As Boolean = True
            For i As Integer = 1 To ScheduleList(120).Count
                If ScheduleList(120).Item(i).VisitorScore = 0 Then
                    bTemp = False
                End If
            Next i
            If bTemp = False Then
                GetStage = "SEASON"
            End If
        End If
    End Function


End Module
