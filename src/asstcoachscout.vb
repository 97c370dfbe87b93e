Imports ElectricUI

''' <summary>
''' The scouting quiz startinglineups.loadTipOff opens when a team's scouting coach is human. The
''' coach answers six questions on the opponent AsstCoachOpp: each right answer adds 1 to the bonus
''' of side AsstCoachSide (0 home, 1 away) and each wrong one takes 1 away, as the six scouting
''' rolls do for a computer scout. The sixth answer goes on to the game screen.
''' </summary>
Public Class asstcoachscout
    Implements IPageModal

    Private ReadOnly sSkill() As String = {"", "scorer", "passer", "ball handler", "rebounder", "shot blocker", "thief"}

    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
    End Sub
    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad
    End Sub
    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown
    End Sub
    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
    End Sub

    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        QuizQuestion = 0
        QuizRight = 0
        Array.Clear(QuestionUsed, 0, QuestionUsed.Length)
        webui.html("#scoutteam", TeamList.Item(AsstCoachTeam).GetSchoolName & " scouts " & TeamList.Item(AsstCoachOpp).GetSchoolName, False)
        LoadQuestion(webui)
    End Sub

    ''' <summary>
    ''' Asks an unused question (iLoadedQ, one skill) on four different opponent players; the one
    ''' rated highest in that skill (the first of equals) is answer iCorrectAnswer.
    ''' </summary>
    Private Sub LoadQuestion(webui As WebUI)
        Dim oTeam As clsTeam = TeamList.Item(AsstCoachOpp)
        Dim iPick(4) As Integer, iBest As Integer = -1, iRating As Integer
        Dim sAnswers As String = ""
        Do
            iLoadedQ = RandomRange(1, 6)
        Loop While QuestionUsed(iLoadedQ)
        QuestionUsed(iLoadedQ) = True
        For i As Integer = 1 To Math.Min(4, oTeam.NumPlayers)
            Do
                iPick(i) = oTeam.GetCurrentPlayers(RandomRange(1, oTeam.NumPlayers))
            Loop While Array.IndexOf(iPick, iPick(i), 1, i - 1) >= 0
            With PlayerList.Item(iPick(i))
                iRating = Choose(iLoadedQ, .GetScoring(1), .GetPassing(1), .GetHandling(1), .GetDReb(1), .GetBlock(1), .GetSteal(1))
                If iRating > iBest Then
                    iBest = iRating
                    iCorrectAnswer = i
                End If
                sAnswers &= "<div class='item' data-value='" & i & "'>" & .GetFirstName & " " & .GetLastName & "</div>"
            End With
        Next
        webui.html("#scoutquestion", "Question " & (QuizQuestion + 1) & " of 6: which " & oTeam.GetSchoolName & " player is the best " & sSkill(iLoadedQ) & "?", False)
        webui.html("#scoutanswers", sAnswers, False)
    End Sub

    ''' <summary>
    ''' iAnswer is the data-value (1 to 4) of the chosen player.
    ''' </summary>
    Public Function loadAnswer(webui As WebUI, iAnswer As Integer) As Object
        Dim iStep As Integer = If(iAnswer = iCorrectAnswer, 1, -1)
        QuizQuestion += 1
        If iStep = 1 Then QuizRight += 1
        If AsstCoachSide = 0 Then HomeBonus += iStep Else AwayBonus += iStep
        webui.executeJavaScript(If(iStep = 1, "showToastgood('Correct')", "showToastbad('Wrong')"))
        If QuizQuestion < 6 Then
            LoadQuestion(webui)
        Else
            webui.html("#scoutresult", QuizRight & " of 6 right", False)
            If PlayType = "2D" Then webui.GoToPage("html/gamescreen2d.html", True)
        End If
        Return Nothing
    End Function

End Class
