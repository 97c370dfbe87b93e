' Runs the summer step of the offseason. It picks which summer camps each team attends and charges
' their budgets, then scores every recruit against every team to set interest and fill AI watch
' lists. It mails human coaches and the commissioner, advances the date, sets each team's starting
' attitude, reports the pro draft and finally moves the UI to a landing page. InitializeTravel is
' the only public method and drives the order: camp choice, SetupRecruits, camp costs, emails,
' AdvanceDate, InitialAttitude, DraftPlayers, then navigation. The class fields are scratch state
' shared between these steps, and teams, coaches, players and recruits are read from the global
' lists in ModGlobals, indexed from 1.
Option Explicit On
Imports ElectricUI
Imports ElectricUI.Au.DataAccess

Public Class CSummerTravel
    ''' <summary>
    ''' Camp prices for the team currently being charged. Slots 1 to 9 match the camp numbers given
    ''' to SetCampVisit, and slot 0 is never used. Every slot is rewritten for each team before any
    ''' subtraction, so no price carries over from the previous team.
    ''' </summary>
    Private iCosts(9) As Integer
    ''' <summary>
    ''' Snapshot of the team values the recruit scoring reads. SetupRecruits fills one entry per
    ''' team so the inner recruit-by-team loop doesn't go back to the global lists. Prestige here is
    ''' current plus historical prestige.
    ''' </summary>
    Private Structure typTeam
        Dim TeamID As Integer
        Dim Prestige As Integer
        Dim Human As Boolean
        Dim State As String
        Dim Academics As Integer
        Dim CoachDI As Integer
    End Structure
    ''' <summary>
    ''' Full path of the rookies file. DraftPlayers sets it, reads the file and later deletes it.
    ''' </summary>
    Private sFile As String
    ''' <summary>
    ''' Region of the team being processed, as returned by GetRegionByGroup for its state. The camp
    ''' rules below expect values 1 to 5.
    ''' </summary>
    Private iReg As Integer
    ''' <summary>
    ''' Current plus historical prestige of the team in the camp loop, compared against the
    ''' grassroots camp tiers.
    ''' </summary>
    Private iPrestige As Integer
    ''' <summary>
    ''' Roll from 1 to 100 used to pick one of three camps for region-5 teams.
    ''' </summary>
    Private iRand As Integer
    ''' <summary>
    ''' Indexed by a team's position in TeamList. With bounds 0 to 363, the league can hold at most
    ''' 363 teams.
    ''' </summary>
    Dim mTeam(363) As typTeam

    ''' <summary>
    ''' Each stage depends on the one before it. Camp flags are set before costs are charged.
    ''' Recruit interest exists before InitialAttitude runs. The date is advanced before
    ''' DraftPlayers dates its email as GameDate - 1.
    ''' </summary>
    Public Sub InitializeTravel()
        Dim t As Integer
        Dim i As Integer
        Dim cList As List(Of Au.DataAccess.insertParameterSQLite) = New List(Of Au.DataAccess.insertParameterSQLite)
        Dim sSQL As String
        Dim sMessage As String

        ' First pass: choose camp visits for each team from its prestige and budget.
        Dim y As Integer = ModGlobals.TeamList.Count
        For t = 1 To y
            With ModGlobals.TeamList.Item(t)
                iReg = ModGlobals.GetRegionByGroup(.GetState)
                iPrestige = .CurrentPrestige + .HistoricalPrestige
                ' Camps are chosen automatically for teams that are not human-owned, for every
                ' team when AutoOffseason is on, and for teams whose head coach (coach slot 1) is
                ' not human. Teams outside this test keep whatever camp flags they already have,
                ' but they are still charged for them in the cost pass.
                If Not .HumanOwned Or ModGlobals.League.AutoOffseason Or Not ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).IsHuman Then
                    'first determine how many camps they can afford based on prestige
                    For i = 1 To 9
                        ' Clearing all nine flags first means last season's picks can't survive,
                        ' because the tiers below only ever set flags to True.
                        .SetCampVisit(False, i)
                    Next
                    ' Only the first matching tier applies, so a team gets at most one of camps 1,
                    ' 2, 3 or 9. And binds tighter than Or, so the first test reads as historical
                    ' >= 55 Or (current >= 12 And total >= 50). Example: historical 50, current
                    ' 12, total 62 gives camp 1. Historical 10, current 5, total 15 misses every
                    ' tier and gets no grassroots camp.
                    If .HistoricalPrestige >= 55 Or .CurrentPrestige >= 12 And iPrestige >= 50 Then
                        'can afford a grassroots elite camp
                        .SetCampVisit(True, 1)
                    ElseIf .HistoricalPrestige >= 40 Or iPrestige >= 40 Then
                        'can afford a mid-level grassroots camp
                        .SetCampVisit(True, 2)
                    ElseIf .HistoricalPrestige >= 30 Or .CurrentPrestige >= 10 Or iPrestige >= 35 Then
                        'can afford a lower level grassroots camp
                        .SetCampVisit(True, 3)
                    ElseIf .HistoricalPrestige >= 15 Or .CurrentPrestige >= 7 Or iPrestige >= 20 Then
                        'can afford lower level grassroots camp
                        .SetCampVisit(True, 9)
                    End If

                    ' Budget decides the other camps, 4 to 8. A budget of 90000 or more gets all
                    ' five. From 52000 up, the team gets a set that depends on its region. From
                    ' 10000 up, it gets one camp. Below 10000 it gets none.
                    If .CurrentBudget >= 90000 Then
                        'can afford all rev camps
                        For i = 4 To 8
                            .SetCampVisit(True, i)
                        Next
                    ElseIf .CurrentBudget >= 52000 Then
                        ' Region 1 takes camps 4, 5 and 6.
                        If iReg = 1 Then '4 6
                            For i = 4 To 6
                                .SetCampVisit(True, i)
                            Next
                        ElseIf iReg = 2 Then '4,6 or 5,7
                            ' Region 2 splits by state: the five listed states take camps 4 to 6,
                            ' and the rest of the region takes 5 to 7.
                            If .GetState = "TN" Or .GetState = "KY" Or .GetState = "SC" Or .GetState = "GA" Or .GetState = "FL" Then
                                For i = 4 To 6
                                    .SetCampVisit(True, i)
                                Next
                            Else
                                For i = 5 To 7
                                    .SetCampVisit(True, i)
                                Next
                            End If
                        ElseIf iReg = 3 Then '4,6 or 5,7
                            ' Region 3 splits the same way: the four listed states take camps 4 to
                            ' 6, and the others take 5 to 7.
                            If .GetState = "MI" Or .GetState = "IN" Or .GetState = "OH" Or .GetState = "IL" Then
                                For i = 4 To 6
                                    .SetCampVisit(True, i)
                                Next
                            Else
                                For i = 5 To 7
                                    .SetCampVisit(True, i)
                                Next
                            End If
                        ElseIf iReg = 4 Then '5,7,8
                            ' Region 4: the three listed states take camps 5, 7 and 8, and the
                            ' rest take 6, 7 and 8.
                            If .GetState = "OK" Or .GetState = "TX" Or .GetState = "NE" Then
                                .SetCampVisit(True, 5)
                                For i = 7 To 8
                                    .SetCampVisit(True, i)
                                Next
                            Else
                                For i = 6 To 8
                                    .SetCampVisit(True, i)
                                Next
                            End If
                        ElseIf iReg = 5 Then 'pick one of 4,5,6 and then 7,8
                            ' Region 5 always gets camps 7 and 8, plus one of 4, 5 or 6 from the
                            ' roll. A roll of 20 or less gives camp 5, 21 to 60 gives camp 4, and
                            ' anything higher gives camp 6.
                            iRand = ModGlobals.RandomRange(1, 100)
                            If iRand <= 20 Then
                                .SetCampVisit(True, 5)
                            ElseIf iRand <= 60 Then
                                .SetCampVisit(True, 4)
                            Else
                                .SetCampVisit(True, 6)
                            End If

                            For i = 7 To 8
                                .SetCampVisit(True, i)
                            Next
                        End If
                    ' One camp numbered iReg + 3, so region 1 gets camp 4 and region 5 gets camp
                    ' 8.
                    ElseIf .CurrentBudget >= 10000 Then
                        .SetCampVisit(True, iReg + 3)
                    End If
                End If
            End With
        Next

        ' Builds recruit interest and AI watch lists. It also fills mTeam and resets each team's
        ' ScholarshipsAvail. This runs before the cost pass and does not read the camp flags.
        SetupRecruits()

        'now determine each team's costs by region
        y = TeamList.Count
        ' Second pass: price each camp for this team and charge it. Each camp is cheaper inside
        ' its home region and cheapest in one state of that region. Example for camp 1: a team in
        ' region 3 in IN pays 2400, any other region-3 team pays 4100, and a team outside region 3
        ' pays 5000. The state test only runs inside the home-region branch.
        For t = 1 To y
            iReg = ModGlobals.GetRegionByGroup(TeamList.Item(t).GetState)
            If iReg <> 3 Then
                iCosts(1) = 5000
            Else
                If TeamList.Item(t).GetState = "IN" Then
                    iCosts(1) = 2400
                Else
                    iCosts(1) = 4100
                End If
            End If

            If iReg <> 1 Then
                iCosts(2) = 4800
            Else
                If TeamList.Item(t).GetState = "NJ" Then
                    iCosts(2) = 2200
                Else
                    iCosts(2) = 3900
                End If
            End If

            If iReg <> 2 Then
                iCosts(3) = 4600
            Else
                If TeamList.Item(t).GetState = "GA" Then
                    iCosts(3) = 2000
                Else
                    iCosts(3) = 3700
                End If
            End If

            ' Camp 9 follows the same pattern at lower prices: 2500 outside region 2, 1800 inside
            ' it and 1000 for FL.
            If iReg <> 2 Then
                iCosts(9) = 2500
            Else
                If TeamList.Item(t).GetState = "FL" Then
                    iCosts(9) = 1000
                Else
                    iCosts(9) = 1800
                End If
            End If

            If iReg <> 1 Then
                iCosts(4) = 4600
            Else
                If TeamList.Item(t).GetState = "NY" Then
                    iCosts(4) = 2000
                Else
                    iCosts(4) = 3700
                End If
            End If

            If iReg <> 2 Then
                iCosts(5) = 4600
            Else
                If TeamList.Item(t).GetState = "TN" Then
                    iCosts(5) = 2000
                Else
                    iCosts(5) = 3700
                End If
            End If

            If iReg <> 3 Then
                iCosts(6) = 4600
            Else
                If TeamList.Item(t).GetState = "IL" Then
                    iCosts(6) = 2000
                Else
                    iCosts(6) = 3700
                End If
            End If

            If iReg <> 4 Then
                iCosts(7) = 4600
            Else
                If TeamList.Item(t).GetState = "TX" Then
                    iCosts(7) = 2000
                Else
                    iCosts(7) = 3700
                End If
            End If

            If iReg <> 5 Then
                iCosts(8) = 4600
            Else
                If TeamList.Item(t).GetState = "NV" Then
                    iCosts(8) = 2000
                Else
                    iCosts(8) = 3700
                End If
            End If

            ' Subtracts the price of every flagged camp from the budget, for every team whatever
            ' its owner. Example: a region-1 team outside NJ and NY with 60000 and camps 2, 4, 5
            ' and 6 pays 3900 + 3700 + 4600 + 4600 = 16800, leaving 43200.
            For i = 1 To 9
                If TeamList.Item(t).GetCampVisit(i) Then
                    TeamList.Item(t).CurrentBudget = TeamList.Item(t).CurrentBudget - iCosts(i)
                End If
            Next
        Next

        'email out each team's travel plans
        y = TeamList.Count
        ' Third pass: emails to the human staff of each team. The head coach and the assigned
        ' recruiting coach are tested separately, so one team can send both sets of mail.
        For t = 1 To y
            'send two emails per team 1) travel costs/plans and 2) recruiting availability info
            If CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).IsHuman Then
                'first perform travel
                sMessage = "Coach - here is the list of summer camps we have confirmed you for this year.<br><br>"
                ' Camps are listed in the order 1, 2, 3, 9, then 4 to 8, with one line for each
                ' flag that is True.
                If TeamList.Item(t).GetCampVisit(1) Then sMessage = sMessage & "Indy Elite Camp<br>"
                If TeamList.Item(t).GetCampVisit(2) Then sMessage = sMessage & "East Coast Jam<br>"
                If TeamList.Item(t).GetCampVisit(3) Then sMessage = sMessage & "Georgia Superstar Camp<br>"
                If TeamList.Item(t).GetCampVisit(9) Then sMessage = sMessage & "JUCO Jamboree<br>"
                If TeamList.Item(t).GetCampVisit(4) Then sMessage = sMessage & "Big Apple Showcase<br>"
                If TeamList.Item(t).GetCampVisit(5) Then sMessage = sMessage & "Memphis Hoop Summit<br>"
                If TeamList.Item(t).GetCampVisit(6) Then sMessage = sMessage & "Chicago Prep Revue<br>"
                If TeamList.Item(t).GetCampVisit(7) Then sMessage = sMessage & "Houston Classic<br>"
                If TeamList.Item(t).GetCampVisit(8) Then sMessage = sMessage & "Las Vegas Revue<br>"

                sMessage = sMessage & "<br><br><br>Athletic Director" & "<br>" & TeamList.Item(t).GetSchoolName
                'add the new email
                cList = New List(Of Au.DataAccess.insertParameterSQLite)
                ' Parameter names match the placeholders in the INSERT below. All mail built in
                ' InitializeTravel is stamped Day 57, before the date advance further down.
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Summer Travel Plans"})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 57})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(1)).CoachID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(1)).TeamID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "travelrecap"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The mail goes into the owner database selected by the head coach's CoachID, so
                ' every human recipient needs an entry in g_ownerDB.
                g_ownerDB(CoachList.Item(TeamList.Item(t).GetCoachID(1)).CoachID).preparedInsert(sSQL, cList, Nothing)


                'now send out recruiting message
                sMessage = "Coach - beginning this week you can officially begin to recruit players for entry into your program next season. Recruiting will take place every week from now until the end of April - remember to set your recruiting instructions every week as they will be cleared out each week (except for your call list). Prior to the season starting your tasks will be recruiting and eventually scheduling practices. Be sure you have set your recruiting instructions before you click the advance button in the left side menu." & _
                            "<br><br>The recruiting page has an option to see a recruiting calendar. That will give you the dates of each recruiting period and their allowed actions." & _
                            "<br><br>Also you should visit the team strategy page so you can assign the coaches you want to be in charge of recruiting and scouting." & _
                            "<br><br>Finally, be aware that the minimum test score for entry into our school is " & GetMinTestScore(TeamList.Item(t).TeamID) & ". Scores are finalized as of January 28th each year so please make an effort to recruit players who will meet that score and only recruit players at the end of the season who have met that score." & _
                            "<br>" & _
                            "<br>" & _
                            "<br>" & _
                            "Athletic Director" & _
                            "<br>" & _
                            TeamList.Item(t).GetSchoolName

                'add the new email
                cList = New List(Of Au.DataAccess.insertParameterSQLite)
                ' Second email to the head coach, built from the same fields apart from subject,
                ' type and message. The message includes the school's minimum test score from
                ' GetMinTestScore.
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Recruiting Begins"})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 57})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(1)).CoachID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(1)).TeamID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "recruitnotice"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(t).GetCoachID(1)).CoachID).preparedInsert(sSQL, cList, Nothing)
                ' The email sound plays only when the recipient is the coach currently loaded in
                ' the UI.
                If CoachList.Item(TeamList.Item(t).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
            End If

            ' Coach slot returned by GetAssignedCoach(1) is passed to GetCoachID to find the
            ' recruiting assistant. Only that coach gets this message.
            If CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(ModGlobals.TeamList.Item(t).GetAssignedCoach(1))).IsHuman Then
                'now send out recruiting message
                sMessage = "Coach - beginning this week we can officially begin to recruit players for entry into our program next season. Recruiting will take place every week from now until the end of April - remember to set your recruiting instructions every week as they will be cleared out each week (except for your call list)." & _
                            "<br><br>As the assistant in charge of recruiting your tasks are to set the call and watch list as well as watch game tape to determine who we should be pursuing. I will take into account the players you have on your watch list and make my own changes to it later on. You are also able to schedule travel to scout recruits in live games and bring recruits in for visits. I will be the one who offers the scholarships and makes the home visits." & _
                            "<br><br>To advance through the offseason click on the advance button but be sure you have done your recruiting tasks first!" & _
                            "<br><br>The recruiting page has an option to see a recruiting calendar. That will give you the dates of each recruiting period and their allowed actions." & _
                            "<br><br>Finally, be aware that the minimum test score for entry into our school is " & GetMinTestScore(TeamList.Item(t).TeamID) & ". Scores are finalized as of January 28th each year so please make an effort to recruit players who will meet that score and only recruit players at the end of the season who have met that score." & _
                            "<br>" & _
                            "<br>" & _
                            "<br>" & _
                            ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).GetFirstName & " " & ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).GetLastName & "<br>" & _
                            "Head Coach" & _
                            "<br>" & _
                            TeamList.Item(t).GetSchoolName

                'add the new email
                cList = New List(Of Au.DataAccess.insertParameterSQLite)
                ' Sender is the head coach by name, while CoachID, TeamID and the target database
                ' below all belong to the assistant.
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Head Coach " & ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).GetFirstName & " " & ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).GetLastName})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Recruiting Begins"})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 57})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(TeamList.Item(t).GetAssignedCoach(1))).CoachID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(t).GetCoachID(TeamList.Item(t).GetAssignedCoach(1))).TeamID})
                cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "recruitnotice"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' Stored in the assistant's own owner database, selected by the assistant's
                ' CoachID.
                g_ownerDB(CoachList.Item(TeamList.Item(t).GetCoachID(TeamList.Item(t).GetAssignedCoach(1))).CoachID).preparedInsert(sSQL, cList, Nothing)
                If CoachList.Item(TeamList.Item(t).GetCoachID(TeamList.Item(t).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
            End If
        Next

        'email out the commish a reminder so they can advance things
        sMessage = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & _
                   "<br><br>To advance through the recruiting week click the advance button in the left side menu."

        'add the new email
        cList = New List(Of Au.DataAccess.insertParameterSQLite)
        ' Commissioner reminder: CoachID and TeamID are 0, and the row goes to g_commishDB instead
        ' of any owner database.
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Recruiting Week"})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 57})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
        cList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "recruiting"})
        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_commishDB.preparedInsert(sSQL, cList, Nothing)

        ' Moves the game on by one day after all the Day-57 mail, so DraftPlayers' GameDate - 1
        ' points back to the day before the new date.
        ModGlobals.AdvanceDate(1)

        'go ahead and determine the initial team attitudes
        y = TeamList.Count
        ' Sets each team's starting attitude by list position, after interest and watch lists
        ' exist.
        For t = 1 To y
            InitialAttitude(t)
        Next

        'then start draft functions
        DraftPlayers()

        'switch to offseason stage instead
        ModGlobals.EmptyBackStack = True
        ' Clears the active-form marker and copies it to sLastForm, so the previous form is not
        ' taken as the last one.
        ModGlobals.sActiveForm = "NO"
        ModGlobals.sLastForm = ModGlobals.sActiveForm
        ' Navigation happens only when SummerSkip is off. A UserLoaded above 0 is a coach: the
        ' dashboard if they have a team, otherwise the office. A value of 0 opens the commissioner
        ' office, and a negative value opens no page.
        If Not ModGlobals.SummerSkip Then
            If ModGlobals.UserLoaded > 0 Then
                If ModGlobals.CoachList.Item(ModGlobals.UserLoaded).TeamID > 0 Then
                    ModGlobals.g_webUI.GoToPage("html/dashboard.html", True)
                Else
                    ModGlobals.g_webUI.GoToPage("html/office.html", True)
                End If
            ElseIf ModGlobals.UserLoaded = 0 Then
                ModGlobals.g_webUI.GoToPage("html/commishoffice.html", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scores every recruit against every eligible team, blending parent and player preferences by
    ''' the recruit's parent influence. It stores the top 20 teams as interest levels, the top 5 by
    ''' parent score and the top 10 by player score. It then rates recruits for AI teams and builds
    ''' their watch lists from interested recruits plus random nearby ones.
    ''' </summary>
    Private Sub SetupRecruits()
        Dim t As Integer
        Dim r As Integer
        Dim p As Integer
        Dim l As Integer
        Dim i As Integer
        'holds team's prestige points, prestige desire, player desire, and point score
        Dim mTeamRec(363) As Double
        ' Player-side score per team.
        Dim mPlayRec(363) As Double
        ' Blended score that decides interest. Ineligible teams hold -100.
        Dim mTotal(363) As Double
        ' Per team, slots 1 to 5 hold the highest Credits among non-senior players (Experience <
        ' 4) at that position. Slots 6 to 9 hold the Credits of the non-senior player in depth
        ' chart slots 6 to 9. These are the bars a recruit's CreditsPot must clear to earn a
        ' quality score.
        Dim mTeamPlay(363, 9) As Integer
        Dim x As Double
        Dim iRecQuality As Integer
        Dim iRateRec As Integer
        Dim iRateTeam As Integer
        Dim iLast As Integer
        Dim iRecNeedRate As Integer
        ' Parallel candidate arrays for one team's watch list: recruit index, credits used for
        ' sorting, and position. They hold at most 1800 candidates.
        Dim dArray(1800) As Integer
        Dim iCrArray(1800) As Integer
        Dim iRArray(1800) As Integer
        Dim toX As Integer
        Dim tempA As Integer
        Dim tempCR As Integer
        Dim tempR As Integer
        ' Slot r is True when position r needs bodies, set from the team's count of non-senior
        ' players under 930 credits.
        Dim fillList(5) As Boolean
        Dim bProceed As Boolean

        'setup teams
        For t = 1 To ModGlobals.TeamList.Count
            'setup teams basic data
            With ModGlobals.TeamList.Item(t)
                mTeam(t).TeamID = .TeamID
                mTeam(t).Prestige = .CurrentPrestige + .HistoricalPrestige
                mTeam(t).Human = .HumanOwned
                mTeam(t).State = .GetState
                mTeam(t).Academics = .Academics
                mTeam(t).CoachDI = ModGlobals.CoachList.Item(.GetCoachID(1)).Discipline

                ' Starts from 13 scholarships and subtracts each scholarship player with
                ' Experience below 4, so players still on the roster next year count against the
                ' limit. Example: 10 scholarship players, 3 of them at Experience 4, leaves 13 - 7
                ' = 6. Any remaining NoScholYearsLeft forces the count to 0.
                .ScholarshipsAvail = 13
                For p = 1 To .NumPlayers
                    If .GetCurrentPlayers(p) > 0 Then
                        If ModGlobals.PlayerList.Item(.GetCurrentPlayers(p)).Scholarship Then
                            If ModGlobals.PlayerList.Item(.GetCurrentPlayers(p)).Experience < 4 Then .ScholarshipsAvail = .ScholarshipsAvail - 1
                        End If
                    End If
                Next

                If .NoScholYearsLeft > 0 Then
                    .ScholarshipsAvail = 0
                End If
            End With

            ' Best non-senior Credits per position, starting at 0, so a position with no such
            ' player sets no bar.
            For r = 1 To 5
                mTeamPlay(t, r) = 0
                For p = 1 To ModGlobals.TeamList.Item(t).NumPlayers
                    If ModGlobals.TeamList.Item(t).GetCurrentPlayers(p) > 0 Then
                        With ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetCurrentPlayers(p))
                            If .Position = r And .Experience < 4 And .Credits > mTeamPlay(t, r) Then
                                mTeamPlay(t, r) = .Credits
                            End If
                        End With
                    End If
                Next p
            Next

            ' Depth slots 6 to 9 count only when filled by a non-senior player; otherwise the bar
            ' stays 0.
            For r = 6 To 9
                mTeamPlay(t, r) = 0
                If ModGlobals.TeamList.Item(t).GetDepthChart(r) > 0 Then
                    With ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetDepthChart(r))
                        If .Experience < 4 Then mTeamPlay(t, r) = .Credits
                    End With
                End If
            Next
        Next
        'setup recruits
        For r = 1 To ModGlobals.RecruitList.Count
            With ModGlobals.RecruitList.Item(r)
                ' ParentInfluence 1 to 5 sets the parents' share of the blend to 0, 15, 30, 60 or
                ' 90 percent. The player's share is the remainder.
                If .ParentInfluence = 1 Then
                    iRateRec = 0
                ElseIf .ParentInfluence = 2 Then
                    iRateRec = 15
                ElseIf .ParentInfluence = 3 Then
                    iRateRec = 30
                ElseIf .ParentInfluence = 4 Then
                    iRateRec = 60
                ElseIf .ParentInfluence = 5 Then
                    iRateRec = 90
                End If
                iRateTeam = 100 - iRateRec

                'run algorithm to rate team need versus recruits taking into account prestige desire
                For t = 1 To ModGlobals.TeamList.Count
                    bProceed = True
                    mTotal(t) = 0
                    ' Eligibility by potential. 930 or more needs prestige 65 or above. 630 to 929
                    ' needs 50, and 370 to 629 needs 40. 250 to 369 excludes teams at 80 or above.
                    ' Below 250 excludes teams at 70 or above and teams outside the recruit's
                    ' region. A test score below the school's minimum then excludes any team.
                    If .CreditsPot >= 930 Then
                        If mTeam(t).Prestige < 65 Then bProceed = False
                    ElseIf .CreditsPot >= 630 Then
                        If mTeam(t).Prestige < 50 Then bProceed = False
                    ElseIf .CreditsPot >= 370 Then
                        If mTeam(t).Prestige < 40 Then bProceed = False
                    ElseIf .CreditsPot >= 250 Then
                        If mTeam(t).Prestige >= 80 Then bProceed = False
                    Else
                        If mTeam(t).Prestige >= 70 Then
                            bProceed = False
                        ElseIf ModGlobals.GetRegionByGroup(.GetHomeState) <> ModGlobals.GetRegionByGroup(mTeam(t).State) Then
                            bProceed = False
                        End If
                    End If

                    'now add test score check
                    If .SAT < GetMinTestScore(mTeam(t).TeamID) Then bProceed = False

                    If bProceed Then
                        'initially this will be team each team believes the player wants minus Team State's desire. Formula used will be:
                        '(poll/100 * rating * desire)
                        mTeamRec(t) = 0
                        mPlayRec(t) = 0
                        mTotal(t) = 0

                        'rate the recruit - first rate the credits available
                        If .CreditsPot > mTeamPlay(mTeam(t).TeamID, .Position) Then
                            iRecQuality = 10
                        ElseIf .CreditsPot > mTeamPlay(mTeam(t).TeamID, 6) Then
                            iRecQuality = 8
                        ElseIf .CreditsPot > mTeamPlay(mTeam(t).TeamID, 7) Then
                            iRecQuality = 6
                        ElseIf .CreditsPot > mTeamPlay(mTeam(t).TeamID, 8) Then
                            iRecQuality = 4
                        ElseIf .CreditsPot > mTeamPlay(mTeam(t).TeamID, 9) Then
                            iRecQuality = 2
                        Else
                            iRecQuality = 1
                        End If

                        'now adjust it based on state rating
                        If .GetHomeState = mTeam(t).State Or (.GetHomeState = "MD" And mTeam(t).State = "DC") Then
                            iRecNeedRate = 10
                        ElseIf ModGlobals.GetRegionByGroup(.GetHomeState) = ModGlobals.GetRegionByGroup(mTeam(t).State) Then
                            iRecNeedRate = 6
                        Else
                            iRecNeedRate = 1
                        End If

                        'ratings: academic, prestige, discipline, credits, state
                        'intial system
                        x = .GetParentWants(1) * (mTeam(t).Academics / 12 * 10)
                        mTeamRec(t) = mTeamRec(t) + x

                        x = .GetParentWants(2) * (mTeam(t).Prestige / 100 * 15)
                        mTeamRec(t) = mTeamRec(t) + x

                        x = .GetParentWants(3) * (mTeam(t).CoachDI / 5 * 10)
                        mTeamRec(t) = mTeamRec(t) + x

                        x = .GetParentWants(4) * (iRecQuality / 10 * 12)
                        mTeamRec(t) = mTeamRec(t) + x

                        x = .GetParentWants(5) * (iRecNeedRate / 10 * 8)
                        mTeamRec(t) = mTeamRec(t) + x

                        ' The same five factors, weighted by the player's own wants instead of the
                        ' parents'.
                        x = .GetPlayerWants(1) * (mTeam(t).Academics / 12 * 10)
                        mPlayRec(t) = mPlayRec(t) + x

                        x = .GetPlayerWants(2) * (mTeam(t).Prestige / 100 * 15)
                        mPlayRec(t) = mPlayRec(t) + x

                        x = .GetPlayerWants(3) * (mTeam(t).CoachDI / 5 * 10)
                        mPlayRec(t) = mPlayRec(t) + x

                        x = .GetPlayerWants(4) * (iRecQuality / 10 * 12)
                        mPlayRec(t) = mPlayRec(t) + x

                        x = .GetPlayerWants(5) * (iRecNeedRate / 10 * 8)
                        mPlayRec(t) = mPlayRec(t) + x

                        ' Example: parent score 40, player score 60, ParentInfluence 3 gives
                        ' 40*0.30 + 60*0.70 = 12 + 42 = 54.
                        mTotal(t) = (mTeamRec(t) * (iRateRec / 100)) + (mPlayRec(t) * (iRateTeam / 100))
                    Else
                        ' -100 and 0 both lose to the strict greater-than-zero searches below, so
                        ' ineligible teams are never picked.
                        mTotal(t) = -100
                        mTeamRec(t) = 0
                        mPlayRec(t) = 0
                    End If
                Next

                'prepare for search for the top twenty
                For l = 20 To 1 Step -1
                    x = 0
                    toX = 0
                    For t = 1 To ModGlobals.TeamList.Count
                        If mTotal(t) > x Then
                            x = mTotal(t)
                            toX = t
                        End If
                    Next

                    'add it to recruit interest
                    .SetInterest(Int(l / 2) + 1, toX)

                    'blank it out for the other searches
                    mTotal(toX) = -100
                Next

                'now update the parent wants
                For l = 1 To 5
                    'prepare for search of parent wants
                    x = 0
                    toX = 0
                    For t = 1 To ModGlobals.TeamList.Count
                        If mTeamRec(t) > x Then
                            x = mTeamRec(t)
                            toX = t
                        End If
                    Next

                    'add it to the parents' top list
                    .SetParentsTop(toX, l)

                    'blank it out for the other searches
                    mTeamRec(toX) = -100
                Next

                'now update the player's wants
                For l = 1 To 10
                    'prepare for search of player wants
                    x = 0
                    toX = 0
                    For t = 1 To ModGlobals.TeamList.Count
                        If mPlayRec(t) > x Then
                            x = mPlayRec(t)
                            toX = t
                        End If
                    Next

                    'add it to the player's top list
                    .SetPlayerTop(toX, l)

                    'blank out for other searches
                    mPlayRec(toX) = -100
                Next

                'now rate the recruit for the teams
                iLast = ModGlobals.TeamList.Count
                ' Rates this recruit only for AI-run teams, using the camp-choice test, that ended
                ' up with positive interest.
                For l = 1 To iLast
                    If (Not ModGlobals.TeamList.Item(l).HumanOwned Or ModGlobals.League.AutoOffseason Or Not ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(l).GetCoachID(1)).IsHuman) AndAlso .GetInterest(l) > 0 Then
                        modRatePlayers.RateRecruit(ModGlobals.TeamList.Item(l).TeamID, r, False)
                    End If
                Next
            End With
        Next
        'for now regardless of team needs choose a recruit's name
        For t = 1 To ModGlobals.TeamList.Count
            'now clear out dArray
            For i = 1 To 1800
                dArray(i) = 0
            Next

            ' Stricter than the camp test: a human-owned team outside AutoOffseason is handled
            ' here only when both the head coach and the assigned recruiting coach are not human.
            If Not ModGlobals.TeamList.Item(t).HumanOwned Or ModGlobals.League.AutoOffseason Or (Not ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(1)).IsHuman And Not ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(t).GetCoachID(ModGlobals.TeamList.Item(t).GetAssignedCoach(1))).IsHuman) Then

                ' l now holds the TeamID, used for interest, scouted credits and the test-score
                ' lookup.
                l = ModGlobals.TeamList.Item(t).TeamID
                'first determine team need
                tempR = 0
                ' A position needs filling when it has three or fewer non-senior players under 930
                ' credits. Example: four such guards set that position's slot to False.
                For r = 1 To 5
                    tempA = 0
                    For p = 1 To ModGlobals.TeamList.Item(t).NumPlayers
                        If ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetCurrentPlayers(p)).Position = r And ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetCurrentPlayers(p)).Experience < 4 And ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetCurrentPlayers(p)).Credits < 930 Then
                            tempA = tempA + 1
                        End If
                    Next

                    If tempA > 3 Then
                        fillList(r) = False
                    Else
                        fillList(r) = True
                    End If
                Next

                ' Starts the candidate list with every recruit already interested in this team, at
                ' that team's scouted credits.
                For r = 1 To ModGlobals.RecruitList.Count
                    With ModGlobals.RecruitList.Item(r)
                        If .GetInterest(l) > 0 Then
                            tempR = tempR + 1
                            dArray(tempR) = r
                            iCrArray(tempR) = .ScoutedCredits(l)
                            iRArray(tempR) = .Position
                        End If
                    End With
                Next

                'if the team has less than 50 recruits then add some random recruits to them
                For r = 1 To ModGlobals.RecruitList.Count
                    ' Tops the list up toward 50 from recruits with no interest. Each must be from
                    ' a close state, have potential no higher than (prestige total/10 + 1)*200,
                    ' have a test score at most 100 below the minimum, and pass a 20 percent roll.
                    ' Example: prestige total 57 gives 6.7*200 = 1340.
                    If tempR < 50 Then
                        With ModGlobals.RecruitList.Item(r)
                            'first check to see if the recruit has min requirements and is in nearby state
                            If ModGlobals.GetCloseStates(ModGlobals.TeamList.Item(t).GetState, .GetHomeState) And .GetInterest(l) <= 0 Then
                                If .CreditsPot <= (Int(ModGlobals.TeamList.Item(t).CurrentPrestige + ModGlobals.TeamList.Item(t).HistoricalPrestige) / 10 + 1) * 200 And .SAT >= (ModGlobals.GetMinTestScore(l) - 100) Then
                                    If ModGlobals.RandomRange(1, 100) <= 20 Then
                                        tempR = tempR + 1
                                        dArray(tempR) = r
                                        ' Random additions are ranked on 85 percent of their
                                        ' scouted credits, so they sort below interested recruits
                                        ' with equal scouting. The result is stored back as an
                                        ' Integer.
                                        iCrArray(tempR) = .ScoutedCredits(l) * 0.85
                                        iRArray(tempR) = .Position
                                    End If
                                End If
                            End If
                        End With
                    Else
                        ' Setting the counter to the last index makes this the final pass once 50
                        ' candidates exist.
                        r = ModGlobals.RecruitList.Count
                    End If
                Next

                'now sort list based on ratings
                iLast = tempR
                ' Bubble sort, highest credits first, with iLast passes of iLast - 1 comparisons.
                ' All three arrays are swapped together so each index still describes one recruit.
                ' An empty list skips the loops.
                For tempR = 1 To iLast
                    toX = iLast - 1
                    For tempCR = 1 To toX
                        If iCrArray(tempCR) < iCrArray(tempCR + 1) Then
                            tempA = dArray(tempCR)
                            dArray(tempCR) = dArray(tempCR + 1)
                            dArray(tempCR + 1) = tempA
                            tempA = iCrArray(tempCR)
                            iCrArray(tempCR) = iCrArray(tempCR + 1)
                            iCrArray(tempCR + 1) = tempA
                            tempA = iRArray(tempCR)
                            iRArray(tempCR) = iRArray(tempCR + 1)
                            iRArray(tempCR + 1) = tempA
                        End If
                    Next
                Next

                'now add the top 50 of the list to the watchlist
                tempA = 0
                ' First fill: in sorted order, take up to 50 recruits who play a needed position
                ' or have 930 or more credits, stored in watch list slots 1 upward.
                For tempR = 1 To iLast
                    If tempA < 50 Then
                        If fillList(iRArray(tempR)) Or iCrArray(tempR) >= 930 Then
                            tempA = tempA + 1
                            ModGlobals.TeamList.Item(t).SetWatchList(dArray(tempR), tempA)
                        End If
                    Else
                        ' Setting the counter to iLast ends the loop once 50 are on the list.
                        tempR = iLast
                    End If
                Next

                ' When fewer than 10 were taken, the remaining recruits are added in sorted order.
                ' These are the ones who play unneeded positions and are under 930. The limit
                ' stays 50, not 10.
                If tempA < 10 Then
                    For tempR = 1 To iLast
                        If tempA < 50 Then
                            If Not (fillList(iRArray(tempR)) Or iCrArray(tempR) >= 930) Then
                                tempA = tempA + 1
                                ModGlobals.TeamList.Item(t).SetWatchList(dArray(tempR), tempA)
                            End If
                        Else
                            tempR = iLast
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only does anything when a rookies file exists in the save folder. It opens that file as a
    ''' SQLite database, ranks rookies by Credits and builds a message of the top 60. Coaches get
    ''' credit for their own draftees. The file is then deleted, every human coach is mailed and the
    ''' game is saved.
    ''' </summary>
    Private Sub DraftPlayers()
        Dim dArray(2000) As Integer
        Dim iArray(2000) As Integer
        Dim t As Integer
        Dim x As Integer
        Dim tempA As Integer
        Dim tempB As Integer
        Dim yPrep As String
        Dim rs As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim toX As Integer
        Dim hList As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim hSQL As String

        ' Dropped before the check so no earlier handle stays in g_miscDB.
        g_miscDB = Nothing
        sFile = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb"
        If fileExists(sFile) Then
            g_miscDB = Nothing
            g_miscDB = New Au.DataAccess.SQLite(My.Application.Info.DirectoryPath + "/app/disk/saves/" + League.GetSaveName + "/" + "rookies.cbb", True, False)

            t = 0
            rs = g_miscDB.loadDataListSQL("SELECT * FROM Rookies")
            ' Copies each row's RookieID and Credits into parallel arrays starting at 1. The
            ' arrays hold at most 2000 rookies.
            For Each row As Dictionary(Of String, Object) In rs
                t = t + 1
                dArray(t) = row.Item("RookieID")
                iArray(t) = row.Item("Credits")
            Next

            ' Bubble sort, highest Credits first, swapping IDs with credits so each pair stays
            ' together.
            For x = 1 To t
                For toX = 1 To t - 1
                    If iArray(toX) < iArray(toX + 1) Then
                        tempB = iArray(toX)
                        iArray(toX) = iArray(toX + 1)
                        iArray(toX + 1) = tempB
                        tempA = dArray(toX)
                        dArray(toX) = dArray(toX + 1)
                        dArray(toX + 1) = tempA
                    End If
                Next
            Next

            ' Picks 1 to 60 follow the sorted order, and each pick re-reads its full row by
            ' RookieID.
            yPrep = "The Professional Basketball Draft took place last night - here are the players that were selected.<br><br>"
            For x = 1 To 60
                rs = g_miscDB.loadDataListSQL("SELECT * FROM Rookies WHERE RookieID = " & dArray(x))
                ' A coach is credited only when the row has a CoachID and the coach at that ID
                ' still has the name stored in CoachName, so a coach slot now held by someone else
                ' gets no credit.
                If rs(0).Item("CoachID") > 0 Then
                    If CoachList.Item(rs(0).Item("CoachID")).GetFirstName & " " & CoachList.Item(rs(0).Item("CoachID")).GetLastName = rs(0).Item("CoachName") Then
                        'add one to the coach's picks
                        ModGlobals.CoachList.Item(rs(0).Item("CoachID")).DraftedPlayers = ModGlobals.CoachList.Item(rs(0).Item("CoachID")).DraftedPlayers + 1
                    End If
                End If
                ' Each pick is one line in the form number, position, name and school in brackets.
                yPrep = yPrep & x & ". " & ModGlobals.ConvertPosition(rs(0).Item("Position")) & " " & rs(0).Item("PlayerName") & " (" & rs(0).Item("School") & ")" & "<br>"
            Next

            ' Deleting the file after reading means the draft is reported and counted only once.
            Kill(sFile)

            g_miscDB = Nothing
            ' Every human coach gets the same draft report, dated the day before the current game
            ' date.
            For x = 1 To CoachList.Count
                If CoachList.Item(x).IsHuman Then
                    'add the correct email to the game
                    hList = New List(Of insertParameterSQLite)
                    hList.Add(New insertParameterSQLite With {.name = "@From", .value = "WSSN News Desk"})
                    hList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "The " & League.SeasonID & " Pro Draft"})
                    hList.Add(New insertParameterSQLite With {.name = "@Message", .value = yPrep})
                    hList.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate - 1})
                    hList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(x).CoachID})
                    hList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    hList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    hList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    hList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    hList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(x).TeamID})
                    hList.Add(New insertParameterSQLite With {.name = "@Type", .value = "draft"})
                    hSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(x).CoachID).preparedInsert(hSQL, hList, Nothing)
                    If ModGlobals.CoachList.Item(x).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                End If
            Next
            ' Saves the league after the draft counts and emails, and only when a rookies file was
            ' processed.
            autoSave()
        End If
    End Sub
End Class
