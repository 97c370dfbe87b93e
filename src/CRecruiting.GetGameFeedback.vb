Imports ElectricUI.Au.DataAccess

Partial Public Class CRecruiting
    ''' <summary>
    ''' Writes what the staff saw when watching one of the recruit's games, on film (bLive False)
    ''' or in person (bLive True), as a note in the human coach's own database. One area of his
    ''' current play is picked at random and judged against the card's A- and C grade lines. Like
    ''' GetFeedback, the note goes to the head coach when human, otherwise to the recruiting coach
    ''' when human; interest is not changed here.
    ''' </summary>
    Private Sub GetGameFeedback(ByVal iTeam As Integer, ByVal iRecruit As Integer, ByVal bLive As Boolean)
        Dim iUserCoachID As Integer = 0
        Dim sSeen As String
        Dim sArea As String
        Dim sNote As String
        Dim iArea As Integer
        Dim iValue As Integer
        Dim iGood As Integer
        Dim iFair As Integer
        Dim vsParams As List(Of insertParameterSQLite)

        If CoachList(TeamList(iTeam).GetCoachID(1)).IsHuman = True Then
            iUserCoachID = CoachList(TeamList(iTeam).GetCoachID(1)).CoachID
        ElseIf CoachList(TeamList(iTeam).GetCoachID(TeamList(iTeam).GetAssignedCoach(1))).IsHuman = True Then
            iUserCoachID = CoachList(TeamList(iTeam).GetCoachID(TeamList(iTeam).GetAssignedCoach(1))).CoachID
        End If

        If iUserCoachID > 0 Then
            With RecruitList(iRecruit)
                If bLive = True Then
                    sSeen = "play in person"
                Else
                    sSeen = "on film"
                End If

                ' iGood and iFair are the A- and C lines of the recruit card's grade for the area.
                iArea = RandomRange(1, 6)
                If iArea = 1 Then
                    sArea = "scoring"
                    iValue = .GetScoring(1)
                    iGood = 40
                    iFair = 24
                ElseIf iArea = 2 Then
                    sArea = "passing"
                    iValue = .GetPassing(1)
                    iGood = 40
                    iFair = 30
                ElseIf iArea = 3 Then
                    sArea = "ball handling"
                    iValue = .GetHandling(1)
                    iGood = 75
                    iFair = 55
                ElseIf iArea = 4 Then
                    sArea = "rebounding"
                    iValue = Int((.GetOReb(1) + .GetDReb(1)) / 2)
                    iGood = 45
                    iFair = 36
                ElseIf iArea = 5 Then
                    sArea = "defense"
                    iValue = .GetDefender(1)
                    iGood = 68
                    iFair = 45
                Else
                    sArea = "athleticism"
                    iValue = .GetAthletic(1)
                    iGood = 90
                    iFair = 74
                End If

                If iValue >= iGood Then
                    sNote = "Watching " & .GetFirstName & " " & sSeen & ", our staff was very impressed with his " & sArea & "."
                ElseIf iValue >= iFair Then
                    sNote = "Watching " & .GetFirstName & " " & sSeen & ", our staff thought his " & sArea & " was solid but nothing special."
                Else
                    sNote = "Watching " & .GetFirstName & " " & sSeen & ", our staff saw that his " & sArea & " needs a lot of work."
                End If
            End With

            vsParams = New List(Of insertParameterSQLite)
            vsParams.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = iRecruit})
            vsParams.Add(New insertParameterSQLite With {.name = "@Date", .value = League.GameDate})
            vsParams.Add(New insertParameterSQLite With {.name = "@Note", .value = sNote})
            g_ownerDB(iUserCoachID).preparedInsert("INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)", vsParams, Nothing)
        End If
    End Sub
End Class
