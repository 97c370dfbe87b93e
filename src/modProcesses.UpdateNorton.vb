' Ranks the fifty slots of the league's Norton list by a stat total and, on three fixed game
' dates, trims the list and sends award emails. Each call reads the player IDs from
' League.GetNortonList, scores them from CurrentStatsList, bubble-sorts IDs and scores together in
' descending order, and writes the reordered IDs back with League.SetNortonList. On game date 273,
' 287 or 308 it zeroes every slot past the top 30, 20 or 10, mails a ranked HTML list to every
' human coach, and mails a congratulation to the human coach of each surviving player's team.
' Emails are inserted into the Emails table of the database that ModGlobals.g_ownerDB returns for
' the recipient's CoachID. Zeroed slots score as empty on later calls, so each cut is permanent
' and later calls only reorder the survivors.
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses
    ''' <summary>
    ''' The ranking pass runs on every call; only the cuts and the emails depend on League.GameDate.
    ''' </summary>
    Private Sub UpdateNorton()
        Dim x As Integer
        Dim y As Integer
        ' The arrays are sized 51 so slots 1 to 50 match the list's own numbering; index 0 is
        ' never read or written.
        Dim TempArray(50) As Integer
        Dim TempScore(50) As Long
        Dim z As Integer
        Dim w As Long
        Dim v As String
        Dim UpdateList As New List(Of insertParameterSQLite)

        x = 1
        Do
            ' TempArray holds the player ID from each slot and TempScore the matching score at the
            ' same index, so the sort can move them as pairs.
            TempArray(x) = League.GetNortonList(x)
            If TempArray(x) > 0 Then
                If CurrentStatsList.Item(TempArray(x)).G > 0 Then
                    With CurrentStatsList.Item(TempArray(x))
                        ' The score adds points, both rebound counts, assists, steals and half the
                        ' blocks. Halving can make the sum fractional, and CLng rounds half to
                        ' even, so a total of 155.5 becomes 156 while 154.5 becomes 154.
                        TempScore(x) = CLng(.Points + .ORebs + .DRebs + .Assists + (.Blocks / 2) + .Steals)
                        ' A player with games is raised to at least 1, so he ranks above players
                        ' with no games (0) and above empty slots (-100).
                        If TempScore(x) <= 0 Then
                            TempScore(x) = 1
                        End If
                    End With
                Else
                    ' A player in the slot with no games yet scores 0, which places him between
                    ' played players and empty slots.
                    TempScore(x) = 0
                End If
            Else
                ' A slot holding 0 or a negative ID counts as empty and gets -100, which sinks it
                ' below every real player. Slots cleared by an earlier cut stay last this way.
                TempScore(x) = -100
            End If

            x = x + 1
        Loop Until x > 50

        ' Bubble sort with 50 outer passes over the adjacent pairs 1-2 through 49-50. That is more
        ' than the 49 passes a 50-item list needs, so the list ends fully sorted by descending
        ' score.
        x = 1
        Do
            y = 1
            Do
                ' Equal scores are never swapped, because the test is strict less-than, so tied
                ' players keep their previous slot order.
                If TempScore(y) < TempScore(y + 1) Then
                    w = TempScore(y)
                    TempScore(y) = TempScore(y + 1)
                    TempScore(y + 1) = w
                    ' The player ID is swapped along with its score, so each ID keeps its own
                    ' score.
                    z = TempArray(y)
                    TempArray(y) = TempArray(y + 1)
                    TempArray(y + 1) = z
                End If

                y = y + 1
            Loop Until y > 49

            x = x + 1
        Loop Until x > 50

        x = 1
        Do
            ' The sorted IDs are written back into slots 1 to 50, with the ID first and the slot
            ' second. Empty slots end up last and keep their non-positive values.
            League.SetNortonList(TempArray(x), x)

            x = x + 1
        Loop Until x > 50

        ' On any date other than these three, the method ends after re-sorting.
        If League.GameDate = 273 Then
            'Top 30 Announcement for the Norton
            x = 31
            ' Zeroes slots 31 to 50 and leaves the 30 highest-ranked players. On later calls these
            ' slots score -100 and stay last.
            Do
                League.SetNortonList(0, x)

                x = x + 1
            Loop Until x > 50

            ' v builds the HTML list that every coach's news email shares, taken from the
            ' just-trimmed list. It relies on each of slots 1 to 30 holding an ID that PlayerList
            ' and TeamList can look up.
            v = ""
            x = 1
            Do
                With PlayerList.Item(League.GetNortonList(x))
                    ' Each entry starts with its slot number. An anchor carrying the PlayerID
                    ' wraps the converted position, first name and last name, and the school name
                    ' follows in parentheses, ending with a line break.
                    v &= x & ". <a playerID=" & .PlayerID & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> " & "(" & TeamList.Item(.TeamID).GetSchoolName & ")" & "<br>"
                End With

                x = x + 1
            Loop Until x > 30

            ' Walks CoachList indexes 1 through Count. Only human coaches receive the news email,
            ' and each receives the same body.
            Dim CoachNum As Integer = CoachList.Count
            For x = 1 To CoachNum
                If CoachList.Item(x).IsHuman Then
                    Dim strMessage As String = "The Norton Award is the most prestigious award given out each year to the player who best demonstrates excellence on the court, in the classroom and in the community. The Norton Committee has cut down the list to 30 candidates for the award this season." & "<br><br>" & v
                    ' Each email gets a new parameter list, so parameters from one insert never
                    ' carry into the next.
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Top 30 Norton Candidates Announced"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    ' The news email is dated 274, one day after the announcement, while the
                    ' per-player emails below use 273.
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 274})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(x).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(x).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "norton"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ' Each insert goes to the database that g_ownerDB returns for the recipient's
                    ' CoachID.
                    ModGlobals.g_ownerDB(CoachList.Item(x).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                End If
            Next x

            ' For each of the 30 survivors, the recipient is the coach whose ID GetCoachID(1)
            ' returns for the player's team, and mail goes out only if that coach is human. Two
            ' honored players from one team produce two emails to the same coach.
            x = 1
            Do
                If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).IsHuman Then
                    Dim strMessage As String = "Congratulations to you and your school, Coach. " & PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " has been named a quarterfinalist for the prestigious Norton Award."
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "Norton Award Committee"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " named as quarterfinalist for the Norton Award"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    ' Dated 273, the day of the cut. The type 'nortonemail' tells these apart from
                    ' the 'norton' news emails.
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 273})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "nortonemail"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                    ' The sound plays only when the recipient is League.CoachLoaded, once per
                    ' email, so a coach with several honored players hears it several times.
                    If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                End If

                x = x + 1
            Loop Until x > 30
        ElseIf League.GameDate = 287 Then
            'Semi-finalists for Norton
            x = 21
            ' Second cut: slots 21 to 50 are zeroed. Slots 31 to 50 have been empty since day 273,
            ' so this drops the players the re-sort just placed 21st to 30th.
            Do
                League.SetNortonList(0, x)

                x = x + 1
            Loop Until x > 50

            ' Rebuilds the shared list from the 20 remaining slots, with the same entry format as
            ' the top-30 list.
            v = ""
            x = 1
            Do
                With PlayerList.Item(League.GetNortonList(x))
                    v &= x & ". <a playerID=" & .PlayerID & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> " & "(" & TeamList.Item(.TeamID).GetSchoolName & ")" & "<br>"
                End With

                x = x + 1
            Loop Until x > 20

            Dim CoachNum As Integer = CoachList.Count
            For x = 1 To CoachNum
                If CoachList.Item(x).IsHuman Then
                    Dim strMessage As String = "The Norton Award is the most prestigious award given out each year to the player who best demonstrates excellence on the court, in the classroom and in the community. The Norton Committee has cut down the list to 20 semifinalists for the award this season." & "<br><br>" & v
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Norton Semifinalists Announced"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    ' News dated 288, the day after this cut; the semifinalist emails below are
                    ' dated 287.
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 288})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(x).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(x).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "norton"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(x).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                End If
            Next x

            ' Uses the same recipient lookup and human check as the quarterfinalist pass, over
            ' slots 1 to 20.
            x = 1
            Do
                If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).IsHuman Then
                    Dim strMessage As String = "Congratulations to you and your school, Coach. " & PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " has been named a semifinalist for the prestigious Norton Award."
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "Norton Award Committee"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " named as semifinalist for the Norton Award"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 287})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "nortonemail"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                    ' Same sound rule as before: played once per email, and only for the coach in
                    ' League.CoachLoaded.
                    If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                End If

                x = x + 1
            Loop Until x > 20
        ElseIf League.GameDate = 308 Then
            'Finalists for Norton
            x = 11
            ' Final cut: zeroes slots 11 to 50, keeping the top 10 from the re-sort done on day
            ' 308.
            Do
                League.SetNortonList(0, x)

                x = x + 1
            Loop Until x > 50

            ' Lists the 10 finalists, built the same way as the earlier lists.
            v = ""
            x = 1
            Do
                With PlayerList.Item(League.GetNortonList(x))
                    v &= x & ". <a playerID=" & .PlayerID & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> " & "(" & TeamList.Item(.TeamID).GetSchoolName & ")" & "<br>"
                End With

                x = x + 1
            Loop Until x > 10

            Dim CoachNum As Integer = CoachList.Count
            For x = 1 To CoachNum
                If CoachList.Item(x).IsHuman Then
                    ' This body tells coaches that finalists also receive All-American status, but
                    ' nothing in this method records that status.
                    Dim strMessage As String = "The Norton Award is the most prestigious award given out each year to the player who best demonstrates excellence on the court, in the classroom and in the community. The Norton Committee has named its 10 finalists for the award this season. Each of these players will also be receiving All-American status for the season." & "<br><br>" & v
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Norton Finalists Announced"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    ' Dated 309, one day after the finalist cut, following the same offset as the
                    ' earlier news emails.
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 309})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(x).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(x).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "norton"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(x).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                End If
            Next x

            ' Finalist congratulations for slots 1 to 10, sent only to human coaches of the
            ' finalists' teams.
            x = 1
            Do
                If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).IsHuman Then
                    Dim strMessage As String = "Congratulations to you and your school, Coach. " & PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " has been named a finalist for the prestigious Norton Award."
                    UpdateList = New List(Of insertParameterSQLite)
                    UpdateList.Add(New insertParameterSQLite With {.name = "@From", .value = "Norton Award Committee"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(League.GetNortonList(x)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(x)).GetLastName & " named as finalist for the prestigious Norton Award"})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Message", .value = strMessage})
                    ' Dated 308, the cut day, as the earlier per-player emails used their own cut
                    ' days.
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Day", .value = 308})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).TeamID})
                    UpdateList.Add(New insertParameterSQLite With {.name = "@Type", .value = "nortonemail"})

                    Dim sqlCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID).preparedInsert(sqlCommand, UpdateList, Nothing)
                    ' The sound again plays only for the coach recorded in League.CoachLoaded.
                    If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(x)).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                End If

                x = x + 1
            Loop Until x > 10
        End If
    End Sub
End Module
