' Ranks every team's incoming recruit class, mails the league ranking to human coaches and
' rebuilds the RecClass table, and separately settles board requests for facilities, budget or
' more time for every team. RankClasses scores qualifying players into the paired RC and RC_ID
' arrays, sorts them in descending order, and uses the sorted order for both the email text and
' the TeamRank column. BoardActions either hands a multiplayer request to CreateBoardBinary and
' leaves, or walks TeamList: it picks a request, applies a random facility loss, judges the
' request and emails the team's first coach if human. Both routines change the shared TeamList,
' CoachList and PlayerList collections and write through g_gameDB and the per-coach g_ownerDB.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Imports System.IO.Compression
Imports Microsoft.Win32
Imports ElectricUI.Au.Utility
Imports ElectricUI.Au.DataAccess
Imports System.Linq

Imports System

Imports System.Collections.Generic

Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Steamworks
Imports ElectricUI
Imports s = System.Diagnostics.Debug
Imports ElectricUI.Au.GameSpecific
Partial Module modProcesses
    Sub RankClasses()
        Dim LoopI As Integer
        Dim LoopTeam As Integer
        '
        'rank the incoming recruit classes based on how many 5 star,
        'how many 4 star, etc. sort that into the rankings database table
        '
        Dim RC(363) As Integer  'array used to temporarily hold the rankings while they sort
        ' RC and RC_ID are filled from index 1 to TeamList.Count and index 0 is unused, so the
        ' league can hold at most 363 teams. The two arrays are always swapped together, so RC(n)
        ' stays the score of team RC_ID(n).
        Dim RC_ID(363) As Integer  'array for the teamid
        Dim I As Integer, I_ID As Integer
        Dim RC_Count As Integer
        Dim RC_Points As Integer
        Dim X As Integer, X1 As Integer, X2 As Integer
        Dim sEmailMsg As String
        Dim insertParams As New List(Of insertParameterSQLite)()
        Dim sSQLEmail As String
        '
        'Loop Teams
        For X = 1 To TeamList.Count
            RC(X) = 0
            ' The TeamID stored here is later used as an index into TeamList, so the code relies
            ' on each team's TeamID equalling its position in TeamList.
            RC_ID(X) = TeamList(X).TeamID
            RC_Count = 0
            '
            'Loop through that team's unsigned seniors.  Any scholarship seniors on the team who haven't used their redshirt cannot sign in this session
            'Instead their recruiting points will be a factor for 4 years
            For I = 1 To TeamList.Item(X).NumPlayers
                With PlayerList(TeamList(X).GetCurrentPlayers(I))
                    ' Only players meeting all three conditions add to the score, and the RecClass
                    ' insert further down uses the same filter.
                    If .Experience = 1 And Not .RedshirtUsed And .Scholarship Then
                        RC_Count = RC_Count + 1
                        '
                        If .CreditsPot >= 1000 Then
                            RC(X) += .CreditsPot
                        ElseIf .CreditsPot >= 800 Then
                            RC(X) += Int(.CreditsPot * 0.9)
                        ElseIf .CreditsPot >= 600 Then
                            RC(X) += Int(.CreditsPot * 0.8)
                        ElseIf .CreditsPot >= 400 Then
                            RC(X) += Int(.CreditsPot * 0.7)
                        ElseIf .CreditsPot >= 200 Then
                            RC(X) += Int(.CreditsPot * 0.6)
                        Else
                            RC(X) += Int(.CreditsPot * 0.5)
                        End If
                    End If
                End With
            Next I
        Next X
        '
        'Sort
        For X1 = 1 To TeamList.Count
            For X2 = 1 To TeamList.Count - 1
                If RC(X2) < RC(X2 + 1) Then
                    I = RC(X2)
                    RC(X2) = RC(X2 + 1)
                    RC(X2 + 1) = I
                    I_ID = RC_ID(X2)
                    RC_ID(X2) = RC_ID(X2 + 1)
                    RC_ID(X2 + 1) = I_ID
                End If
            Next X2
        Next X1
        '
        'Print out rank to an email for each team
        sEmailMsg = "Here are the recruit class rankings for the entire league as ranked by the Courtside Media Channel.<br><br>"
        ' After sorting, position X is the team's rank. Human-owned schools are shown in bold
        ' blue, and all other schools are shown as plain lines.
        For X = 1 To TeamList.Count
            If TeamList(RC_ID(X)).HumanOwned Then
                sEmailMsg = sEmailMsg & "<font color='#22a7f0'><b>" & X & ". " & (TeamList(RC_ID(X)).GetSchoolName) & "</b></font><br>"
            Else
                sEmailMsg = sEmailMsg & (X & ". " & TeamList(RC_ID(X)).GetSchoolName) & "<br>"
            End If
        Next X
        '
        'Email class rankings
        For X = 1 To CoachList.Count
            If CoachList(X).IsHuman Then
                ' A new parameter list is built for each coach so that the previous coach's
                ' parameters are not carried over into this insert.
                insertParams = New List(Of insertParameterSQLite)()
                insertParams.Add(New insertParameterSQLite With {.name = "@From", .value = "CMC"})
                insertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Recruit Class Rankings"})
                insertParams.Add(New insertParameterSQLite With {.name = "@Message", .value = sEmailMsg})
                insertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = (League.GameDate)})
                insertParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = (CoachList(X).CoachID)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Read", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Player", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = (CoachList(X).TeamID)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "recruitrank"})
                sSQLEmail = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(X).CoachID).preparedInsert(sSQLEmail, insertParams, Nothing)
                '
                'If they are logged in play the email sound
                If CoachList(X).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next X
        '
        'Avoid compounding issues, dump the current contents of the recruit classes table
        g_gameDB.executeSQL("DELETE FROM RecClass", Nothing)
        '
        'Loop Teams and record their seniors
        For LoopTeam = 1 To 25
            For LoopI = 1 To (TeamList(RC_ID(LoopTeam)).NumPlayers)
                '
                If PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI)).Experience = 1 And Not PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI)).RedshirtUsed And PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI)).Scholarship Then
                    Dim thisPlayer As clsPlayer = PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI))
                    '
                    'insert into the database
                    insertParams = New List(Of insertParameterSQLite)()
                    insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = (RC_ID(LoopTeam))})
                    insertParams.Add(New insertParameterSQLite With {.name = "@TeamRank", .value = (LoopTeam)})
                    insertParams.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = (PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI)).PlayerID)})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Points", .value = (PlayerList(TeamList(RC_ID(LoopTeam)).GetCurrentPlayers(LoopI)).CreditsPot)})
                    sSQLEmail = "INSERT INTO RecClass (TeamID, TeamRank, PlayerID, Points) VALUES (@TeamID, @TeamRank, @PlayerID, @Points)"
                    g_gameDB.preparedInsert(sSQLEmail, insertParams, Nothing)

                End If
            Next LoopI
        Next LoopTeam
    End Sub
    ''' <summary>
    ''' Every team gets a board decision each time this runs. iRequest is the human's choice: 1 is
    ''' facilities, 2 is budget and 3 is more time. iTeamRequest, indexed like TeamList, is given by
    ''' the commissioner's multiplayer run (MPBoardRun): it supplies each human team's own request in
    ''' place of iRequest, and the decisions are then made here instead of sending the request to
    ''' the server.
    ''' </summary>
    Sub BoardActions(iRequest As Integer, Optional iTeamRequest As Integer() = Nothing)
        Dim iTeamID As Integer, iNum As Integer, iChance As Integer, iRatio As Integer, X As Integer
        Dim CR As New CRecruiting
        Dim sRequest As String, sReason As String, sEmail As String
        Dim SuccessCheck As Boolean
        Dim iPresA As Integer, iPresF As Integer
        Dim BudgetCheck As Boolean
        Dim iHistoPres As Integer, iBudget As Integer, iTBudget As Integer
        Dim iRequest2 As Integer = Nothing
        Dim insertParams As New List(Of insertParameterSQLite)()
        Dim emailMsg As String
        Dim sSQLEmail As String
        Dim sSQLInsEmail As String
        '
        g_webUI.executeJavaScript("vbBoardDisplay()")
        '
        'determine if success or fail
        sReason = ""
        '
        'If multiplayer, johnny five is out and server will make the decision
        If League.IsMPLeague And iTeamRequest Is Nothing Then
            'send request to server
            CreateBoardBinary(iRequest)
            '
            '
            If UserLoaded > 0 Then
                If modGlobals.CoachList.Item(UserLoaded).TeamID > 0 Then
                    g_webUI.GoToPage("html/dashboard.html", True)
                Else
                    g_webUI.GoToPage("html/office.html", True)
                End If
            ElseIf UserLoaded = 0 Then
                g_webUI.GoToPage("html/commishoffice.html", True)
            End If
            '
            Exit Sub
        End If
        '
        iRequest2 = iRequest
        ' sRequest is taken from the human's request only and is used in every email. iRequest is
        ' overwritten for each team, so iRequest2 keeps the original choice. Given iTeamRequest,
        ' iRequest2 follows each team's request, so sRequest names that team's own request.
        For X = 1 To TeamList.Count
            SuccessCheck = False
            ' A team is run by the computer if it is not human-owned or its first coach is not
            ' human. Its random request is 1 to 5 for facilities (50%), 6 to 9 for budget (40%) or
            ' 10 for more time (10%).
            If Not TeamList.Item(X).HumanOwned Or Not CoachList.Item(TeamList.Item(X).GetCoachID(1)).IsHuman Then
                iChance = RandomRange(1, 10)
                If iChance <= 5 Then
                    iRequest = 1
                ElseIf iChance <= 9 Then
                    iRequest = 2
                Else
                    iRequest = 3
                End If
            ElseIf iTeamRequest Is Nothing Then
                iRequest = iRequest2
            Else
                iRequest = iTeamRequest(X)
            End If
            If iTeamRequest IsNot Nothing Then iRequest2 = iRequest
            ' Any value other than 1 or 2 falls through to the more-time wording.
            If iRequest2 = 1 Then
                sRequest = "facility upgrades"
            ElseIf iRequest2 = 2 Then
                sRequest = "a budget increase"
            Else
                sRequest = "a little more time to meet the team's goals"
            End If
            '
            'Board facility reduction
            iChance = RandomRange(1, 100)
            If TeamList.Item(X).Facilities >= 12 Then
                If iChance <= 10 Then
                    TeamList.Item(X).Facilities = TeamList.Item(X).Facilities - 1
                End If
            Else
                If iChance <= 20 And TeamList.Item(X).Facilities > 1 Then
                    TeamList.Item(X).Facilities = TeamList.Item(X).Facilities - 1
                End If
            End If

            ' A request outside 1 to 3 matches none of the branches, so SuccessCheck stays False
            ' and the team is sent a denial.
            If iRequest = 1 Then
                'facility upgrade request
                If TeamList.Item(X).WinPct >= 500 And TeamList.Item(X).Facilities < 12 Then
                    If TeamList.Item(X).Facilities <= 3 Then
                        ' Example: with Facilities 2, CurrentPrestige 10 and HistoricalPrestige
                        ' 20, the chance is 30 + 10 + 20 = 60. A roll from 1 to 60 raises
                        ' Facilities to 5.
                        iChance = Int(30 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 3
                            SuccessCheck = True
                        End If
                    ElseIf TeamList.Item(X).Facilities <= 6 Then
                        ' With the same prestige values, the chance here is Int(50 / 2) = 25%.
                        ' Because the division is floating point, Int floors the result.
                        iChance = Int((20 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 2)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 3
                            SuccessCheck = True
                        End If
                    ElseIf TeamList.Item(X).Facilities <= 9 Then
                        ' Example: CurrentPrestige 10 and HistoricalPrestige 20 give Int(40 / 4) =
                        ' 10, a 10% chance of +2.
                        iChance = Int((10 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 4)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 2
                            SuccessCheck = True
                        End If
                    Else
                        iChance = Int((TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 4)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 1
                            SuccessCheck = True
                        End If
                    End If
                    If Not SuccessCheck Then
                        sReason = "We think the facilities are appropriate for this program. If you grow the prestige of the program we may reconsider."
                    End If
                Else
                    If TeamList.Item(X).WinPct < 500 Then
                        sReason = "We are not putting that kind of money into a losing program."
                    Else
                        sReason = "We think the facilities are in great shape already and don't see the reason to upgrade them further."
                    End If
                End If
            ElseIf iRequest = 2 Then
                'budget increase request
                BudgetCheck = False
                ' Programs with a combined prestige of 40 or more need a WinPct of at least 500 to
                ' qualify. Weaker programs qualify with 400.
                If TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige >= 40 Then
                    If TeamList.Item(X).WinPct >= 500 Then
                        BudgetCheck = True
                    End If
                Else
                    If TeamList.Item(X).WinPct >= 400 Then
                        BudgetCheck = True
                    End If
                End If
                ' The budget before any change is saved here so that the approval email can quote
                ' both the old and the new amounts.
                iTBudget = TeamList.Item(X).OrigBudget

                ' A raise is possible only when less than 10% of OrigBudget is left in
                ' CurrentBudget and the results check passed, and even then it succeeds only on a
                ' 35% roll.
                If (TeamList.Item(X).CurrentBudget / TeamList.Item(X).OrigBudget < 0.1) And BudgetCheck Then
                    iChance = RandomRange(1, 100)
                    If iChance <= 35 Then
                        iHistoPres = TeamList.Item(X).HistoricalPrestige
                        ' The target budget grows with HistoricalPrestige in steps. Examples: 10
                        ' gives 10 * 2000 + 125000 = 145000; 20 gives 5 * 2250 + 155000 = 166250;
                        ' 60 gives 10 * 5000 + 231000 = 281000; -3 gives (11 - 3) * 7500 + 50000 =
                        ' 110000.
                        If iHistoPres < 15 And iHistoPres >= 0 Then
                            iBudget = CInt(iHistoPres * 2000 + 125000)
                        ElseIf iHistoPres < 0 Then
                            iBudget = CInt((11 - ((iHistoPres) * -1)) * 7500 + 50000)
                        ElseIf iHistoPres < 50 Then
                            iBudget = CInt(((iHistoPres - 15) * 2250) + 155000)
                        ElseIf iHistoPres < 70 Then
                            iBudget = CInt(((iHistoPres - 50) * 5000) + 231000)
                        Else
                            iBudget = CInt(((iHistoPres - 70) * 10000) + 400000)
                        End If
                        ' If the target is higher, OrigBudget jumps to it. Otherwise OrigBudget
                        ' grows by 5% and Int floors the result, so 200000 becomes 210000. Either
                        ' way the request succeeds.
                        If iBudget > TeamList.Item(X).OrigBudget Then
                            TeamList.Item(X).OrigBudget = iBudget
                            SuccessCheck = True
                        Else
                            TeamList.Item(X).OrigBudget = Int(TeamList.Item(X).OrigBudget * 1.05)
                            SuccessCheck = True
                        End If
                    Else
                        sReason = "We think you're doing just fine with the budget you already have."
                    End If
                Else
                    If Not BudgetCheck Then
                        sReason = "We see no reason to increase the budget with the kind of results you are getting."
                    Else
                        sReason = "We don't see the need to increase the budget when you didn't even use most of what you already have."
                    End If
                End If
            ElseIf iRequest = 3 Then
                'extra time
                If CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating <= 6 Then
                    ' The chance out of 10 is Int(WinPct / 100). For example, a WinPct of 650
                    ' gives 6, so rolls of 1 to 6 (60%) succeed, and a WinPct of 1000 or more
                    ' always succeeds.
                    iChance = Int(TeamList.Item(X).WinPct / 100)
                    iNum = RandomRange(1, 10)
                    If iNum <= iChance Then
                        CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating = CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating + 1
                        SuccessCheck = True
                    Else
                        sReason = "We don't see the reason to give you any extra considerations. We will judge you based on what was expected of you."
                    End If
                Else
                    sReason = "We already have all the confidence in the world in you. Keep up the good work."
                End If
            End If
            '
            'email coach requesting action
            If modGlobals.CoachList.Item(TeamList.Item(X).GetCoachID(1)).IsHuman Then
                insertParams = New List(Of insertParameterSQLite)()
                insertParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                If SuccessCheck Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Request Approved"})
                    ' Only a budget approval quotes amounts, formatted with "0,000". For example,
                    ' 166250 is shown as 166,250.
                    If iRequest = 2 Then
                        emailMsg = "Coach - the school's board of directors has approved your request for " & sRequest & ". The budget will increase from $" & Format(iTBudget, "0,000") & " to $" & (Format(TeamList.Item(X).OrigBudget, "0,000") & ". Congratulations and good luck next season!<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName)
                    Else
                        emailMsg = "Coach - the school's board of directors has approved your request for " & sRequest & ". Congratulations and good luck next season!<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName
                    End If
                    insertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = ("requestapproved")})
                Else
                    insertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Request Denied"})
                    ' A denial quotes sReason, which was set by whichever branch rejected the
                    ' request.
                    emailMsg = "Coach - the school's board of directors has denied your request for " & sRequest & ". The following is the reason they gave for denying the request.<br><br>" & sReason & "<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName
                    insertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = ("requestdenied")})
                End If
                insertParams.Add(New insertParameterSQLite With {.name = "@Message", .value = (emailMsg)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = (364)})
                insertParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = (modGlobals.CoachList.Item(TeamList.Item(X).GetCoachID(1)).CoachID)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Read", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Player", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = (modGlobals.CoachList.Item(TeamList.Item(X).GetCoachID(1)).TeamID)})

                sSQLEmail = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(X).GetCoachID(1)).CoachID).preparedInsert(sSQLEmail, insertParams, Nothing)
                '
                'If they are logged in play the email sound
                If CoachList.Item(TeamList.Item(X).GetCoachID(1)).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next X
        '
        CR.InitializeRecruiting(True)
        ' Reached only in single player or with iTeamRequest, after recruiting has been reinitialized
        ' following all board results.
        If UserLoaded > 0 Then
            ' This uses the same navigation rule as the multiplayer exit above, with a negative
            ' UserLoaded again leaving the page unchanged.
            If modGlobals.CoachList.Item(UserLoaded).TeamID > 0 Then
                g_webUI.GoToPage("html/dashboard.html", True)
            Else
                g_webUI.GoToPage("html/office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            g_webUI.GoToPage("html/commishoffice.html", True)
        End If
    End Sub
End Module
